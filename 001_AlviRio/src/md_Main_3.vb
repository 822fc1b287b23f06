' Carries out the secondary commands and window actions started from md_Main2. Elevate and
' Deactivate decrypt a semicolon list of product|code pairs and recreate each license, and
' Deactivate also deactivates each one. The notification verbs show frmInvisible and, on a click,
' open the activation window for all apps or for one app. Before acting, each verb loads an
' optional password argument into both License and MyPasswords. License.TemporaryNoNotification is
' raised around the licensing calls and lowered afterwards.
Imports System.IO
Imports System.Windows.Forms
Imports AlviRio.XProtocol
Imports AlviRio.MyPasswords

Friend Class md_Main_3

    Shared Sub RunSecondaryCommand(ByVal args As String())
        Dim result As String = ""
        Dim myPassword As String
        ' For Elevate and Deactivate, args(2) is the encrypted list and args(3) the optional
        ' password; the other verbs use args(2) as the password.
        If args(1) = "Elevate" Then
            myPassword = args(2)
            Try
                result = args(3)
            Catch ex As Exception

            End Try

            ' An absent or empty password argument skips loading rather than passing an empty
            ' string.
            If result <> "" Then
                License.Load_License_MY_FromFile(result)
                MyPasswords.Load_License_MY_FromFile(result)
            End If
            ElevateAllLicenses(myPassword, False)
            Exit Sub
        ElseIf args(1) = "Deactivate" Then
            myPassword = args(2)
            Try
                result = args(3)
            Catch ex As Exception

            End Try

            If result <> "" Then
                License.Load_License_MY_FromFile(result)
                MyPasswords.Load_License_MY_FromFile(result)
            End If
            ElevateAllLicenses(myPassword, True)
            Exit Sub
        End If

        ' Loading License MY
        Try
            result = args(2)
        Catch ex As Exception

        End Try

        If result <> "" Then
            License.Load_License_MY_FromFile(result)
            MyPasswords.Load_License_MY_FromFile(result)
        End If
        Dim lastparam As String

        Try
            ' args(3) is the notification message; when absent it is Nothing, which frmInvisible
            ' treats as empty and replaces with its default text.
            lastparam = args(3)
        Catch ex As Exception
            lastparam = Nothing
        End Try

        ' Any other verb falls through after the password load and shows nothing.
        If args(1) = "ShowDesktopNotification" Then
            ShowDeskTopUpdateNotifications(lastparam)
            Exit Sub
        ElseIf args(1) = "ShowActivationNotification" Then
            ' This verb requires args(4), the app passed to ActivateApps_ShowApp when the alert is
            ' clicked.
            Dim myApp As String = args(4)
            ShowDeskTopUpdateNotifications(lastparam, myApp)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Encrypts the answer file in place by reading its text and writing the result to the same
    ''' path, then opens its folder. An encryption error is shown, but the folder is still opened.
    ''' </summary>
    Public Shared Sub GenerateApps_xml(ByVal answerpath As String)
        Try
            BrettCrypto.Encrypt2File(System.IO.File.ReadAllText(answerpath), MyPasswords.const_Password, answerpath)
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Application.Info.ProductName)
        End Try
        Try
            System.Diagnostics.Process.Start(Path.GetDirectoryName(answerpath))
        Catch ex As System.ComponentModel.Win32Exception
            ' Mono 6 does not hand a folder to the system's opener (mono/mono#17204): call the opener itself.
            System.Diagnostics.Process.Start("xdg-open", """" & Path.GetDirectoryName(answerpath) & """")
        End Try

    End Sub

    ''' <summary>
    ''' Uses the first "License MY*.dll" match in the application folder, in the order GetFiles
    ''' returns them; a failed load is ignored.
    ''' </summary>
    Private Shared Sub _LoadLicenseMYIfFound()
        Dim files() As String
        files = System.IO.Directory.GetFiles(My.Application.Info.DirectoryPath, "License MY*.dll")

        If files.Count > 0 Then
            Dim filepath As String = files(0)
            Try
                License.Load_License_MY_FromFile(filepath)
                MyPasswords.Load_License_MY_FromFile(filepath)
            Catch ex As Exception
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Expects allcodes to decrypt to entries like "ProductA|1234;ProductB|5678", with each name
    ''' ending at the first "|". Any failure, such as an entry without "|", silently abandons the
    ''' remaining entries. Finally still clears TemporaryNoNotification. Without deactivate, the
    ''' loop only constructs each license with an empty Version.
    ''' </summary>
    Public Shared Sub ElevateAllLicenses(allcodes As String, deactivate As Boolean)
        Try
            License.TemporaryNoNotification = True
            allcodes = BrettCrypto.Decrypt(allcodes, MyPasswords.const_Password)

            Dim alllicenses() As String = allcodes.Split(New String() {";"}, StringSplitOptions.None)
            For Each licenseEntry As String In alllicenses
                Dim index As Integer = licenseEntry.IndexOf("|")
                Dim pName As String = licenseEntry.Substring(0, index)
                Dim iCode As String = licenseEntry.Substring(index + 1)
                Dim this_license As License = License.NewLicense(New LicenseOptions With {.ProductName = pName, .iCode = iCode, .ProductVersion = New Version}, MyPasswords.const_Password)
                If deactivate = True Then
                    this_license.Deactivate()
                End If
            Next
        Catch ex As Exception
        Finally
            License.TemporaryNoNotification = False
        End Try
    End Sub

    ''' <summary>
    ''' ShowUpdateOnly skips the License MY lookup and opens the update-only view.
    ''' </summary>
    Public Shared Sub ShowActivateApps(Optional ShowUpdateOnly As Boolean = False)
        License.TemporaryNoNotification = True
        If ShowUpdateOnly = True Then
            License.ActivateApps_ShowUpdateOnly(MyPasswords.const_Password)
        Else
            _LoadLicenseMYIfFound()
            License.ActivateApps(MyPasswords.const_Password)
        End If

        License.TemporaryNoNotification = False
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until frmInvisible hides itself on alert close or click, and only a click
    ''' opens the activation window. A Nothing or empty activateapp opens it for every app, any
    ''' other value for that app.
    ''' </summary>
    Friend Shared Sub ShowDeskTopUpdateNotifications(Message As String, Optional activateapp As String = Nothing)
        Dim Form As New frmInvisible
        With Form
            .Message = Message
            .ShowDialog()
            If .Clicked = True Then
                License.TemporaryNoNotification = True
                ' Get All Applications
                If activateapp = Nothing = True Then
                    ShowActivateApps(True)
                Else
                    License.ActivateApps_ShowApp(MyPasswords.const_Password, activateapp)
                End If
                License.TemporaryNoNotification = False
            End If
        End With
        ' Disposing the form also removes its shared AlertClosed subscription.
        Form.Dispose()
    End Sub

End Class
