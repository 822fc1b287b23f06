' Holds the name and constants shared by the licence classes and the bytes of a loaded licence MY
' file, and passes key generation on to KeyGen0.
Imports System.IO

Namespace XProtocol

    Public Class MyPasswords

        Public Const AlviRio_Name As String = "AlviRio"
        Public Const const_Password As String = "<CONST_PASSWORD>"
        Public Const const_Licensed As String = "<CONST_LICENSED>"

        ''' <summary>The content of the loaded licence MY file; Nothing until one is loaded.</summary>
        Public Shared mLicense_MY As Byte()

        Public Shared Sub Load_License_MY_FromFile(ByVal path As String)
            ' An empty, null or nonexistent path returns early and leaves any bytes loaded earlier
            ' in place.
            If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then Exit Sub
            mLicense_MY = File.ReadAllBytes(path)
        End Sub

        Public Shared Function KeyGen(ByVal Text As String, ByVal myCode As String, ByVal version As Integer) As String
            ' Only scheme 0 is accepted; any other version throws before KeyGen0 runs.
            If version <> 0 Then
                Throw New ArgumentOutOfRangeException("version")
            End If
            Return KeyGen0(Text, myCode)
        End Function

    End Class

End Namespace
