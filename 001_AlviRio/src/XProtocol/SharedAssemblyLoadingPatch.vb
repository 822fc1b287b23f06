Imports System.IO
Imports System.Reflection

Namespace XProtocol

    ''' <summary>
    ''' Resolves the assemblies that the runtime does not find beside the program from one folder
    ''' (the program's own folder when none is given), for the given assembly names or for all when
    ''' none are given.
    ''' </summary>
    Public Class SharedAssemblyLoadingPatch

        Private Shared mFolder As String
        Private Shared mNames As String()

        Public Shared Sub Patch(ByVal folder As String, ByVal names As String())
            If mFolder Is Nothing Then
                AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf Resolve
            End If
            mFolder = If(folder, AppDomain.CurrentDomain.BaseDirectory)
            mNames = names
        End Sub

        Private Shared Function Resolve(ByVal sender As Object, ByVal args As ResolveEventArgs) As Assembly
            Dim name As String = New AssemblyName(args.Name).Name
            If mNames IsNot Nothing AndAlso Not mNames.Contains(name, StringComparer.OrdinalIgnoreCase) Then
                Return Nothing
            End If
            Dim candidate As String = Path.Combine(mFolder, name & ".dll")
            If File.Exists(candidate) Then
                Return Assembly.LoadFrom(candidate)
            End If
            Return Nothing
        End Function

    End Class

End Namespace
