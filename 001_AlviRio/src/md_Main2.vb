' Dispatches command-line requests. With no arguments it opens the activation window; "4.3" goes
' to md_Main_3.RunSecondaryCommand, and another fixed first argument stores an encrypted second
' argument. NETWORKLICENSE and SETUP_P_TRIAL configure licensing directly. Otherwise the first two
' arguments name a request file and an answer file in the temp folder. The request is read and
' deleted, its lines select SAVE_APPS, KEYGEN or a license check, and the result is written to the
' answer file.
Imports System.Windows.Forms
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Runtime.CompilerServices
Imports AlviRio.XProtocol

Class md_Main2
    Shared Sub Main(ByVal arg As String())

        Dim myPassword As String = ""
        ' Set before any dispatch; ShowActivateApps in md_Main_3 clears it again when it finishes.
        License.TemporaryNoNotification = True

        If arg Is Nothing Then
            md_Main_3.ShowActivateApps()
            Exit Sub
        ElseIf arg.Length = 0 Then
            md_Main_3.ShowActivateApps()
            Exit Sub
        End If

        If arg(0) = "4.3" Then
            md_Main_3.RunSecondaryCommand(arg)
            Exit Sub
        End If

        If arg(0) = "99e794706fbe4e8a94c6d81e59b34196" Then
            License.Set99e794706fbe4e8a94c6d81e59b34196(BrettCrypto.Encrypt(arg(1),
                                                   "<ENCRYPTION_PASSWORD>"))
            md_Main_3.ShowActivateApps()
            Exit Sub
        End If

        ' arg(1) is read for every remaining command, so at least two arguments are required from
        ' here on.
        Dim filename As String = arg(0)
        Dim answerfileName As String = arg(1)

        Try
            ' These keywords are matched case-insensitively through ToUpper, unlike the
            ' exact-string checks above.
            If filename.ToUpper = "NETWORKLICENSE" Then
                Dim nlocalIp As String = Nothing
                Dim oAddress As String = arg(1)
                Dim pAddress As String = arg(2)

                ' arg(3) is the local IP and arg(4) the password; with fewer arguments they stay
                ' Nothing and empty.
                If arg.Length >= 4 Then
                    nlocalIp = arg(3)
                End If

                If arg.Length >= 5 Then
                    myPassword = arg(4)
                End If

                License.Load_License_MY_FromFile(myPassword)
                MyPasswords.Load_License_MY_FromFile(myPassword)

                License.SetNetworkLicenseAddress(oAddress, pAddress, nlocalIp, myPassword)
                Exit Sub
            ElseIf filename.ToUpper = "SETUP_P_TRIAL" Then
                Dim myUrl As String = ""
                Dim myInstOwner As String = arg(1)
                ' A missing URL leaves myUrl empty instead of failing the command.
                Try
                    myUrl = arg(2)
                Catch ex As Exception
                End Try

                ' The password is taken only when exactly four arguments are given; any other
                ' count uses an empty one.
                If arg.Count = 4 Then
                    myPassword = arg(3)
                Else
                    myPassword = ""
                End If

                License.Load_License_MY_FromFile(myPassword)
                MyPasswords.Load_License_MY_FromFile(myPassword)

                License.SetPurchaseTrial(myInstOwner, myUrl, MyPasswords.const_Password, myPassword)
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message, My.Application.Info.ProductName)
            Exit Sub
        End Try


        ' The last argument is the password whatever the count, so with exactly two arguments it
        ' is the answer file name itself.
        myPassword = arg.Last()
        License.Load_License_MY_FromFile(myPassword)
        MyPasswords.Load_License_MY_FromFile(myPassword)

        Dim tempPath As String = System.IO.Path.GetTempPath
        Dim filepath As String
        ' Callers pass bare names; a rooted name would replace the temp folder under Path.Combine
        ' rules.
        filepath = System.IO.Path.Combine(tempPath, filename)

        Dim answerfilepath As String
        answerfilepath = System.IO.Path.Combine(tempPath, answerfileName)

        Dim lines() As String ' 0 = description of file

        Try
            Dim txtparameter As String = System.IO.File.ReadAllText(filepath)
            ' Deleting right after reading consumes the request once; a repeat with the same name
            ' fails on the read and shows the error box.
            System.IO.File.Delete(filepath)

            ' Lines split on CRLF only, so a file with bare LF line ends arrives as one line, and
            ' every field after the product name is missing.
            lines = txtparameter.Split(New String() {vbCrLf}, StringSplitOptions.None)

            Dim ProductName, iCode, AppPath, OpType, _
iTrialDays As String
            Dim iTrialMode, iTrialLimit As Integer
            Dim IsPurchaseTrial As Boolean
            Dim IsNotNetwork As Boolean
            Dim iActivateKey As Long
            Dim iAlternativeMessage1 As String = ""
            Dim iAlternativeMessage2 As String = ""
            Dim iAlternativeMessage3 As String = ""

            ProductName = ""
            iCode = ""
            OpType = ""
            AppPath = ""
            iTrialDays = ""
            iTrialMode = Nothing
            iTrialLimit = Nothing
            iActivateKey = Nothing

            ProductName = lines(0)

            If ProductName.ToUpper = "SAVE_APPS" Then
                md_Main_3.GenerateApps_xml(answerfilepath)
                Exit Sub
            ElseIf ProductName.ToUpper = "KEYGEN" Then
                Dim lic_Product As String = lines(1)
                iCode = lines(2)
                ' A key is generated only when the fourth line equals MyPasswords.const_Password;
                ' otherwise the answer file gets the *InvalidSyntax* marker.
                If lines(3) = MyPasswords.const_Password Then
                    Dim lic_Answer As String = ""
                    lic_Answer = MyPasswords.KeyGen(lic_Product, iCode, 0)
                    File.WriteAllText(answerfilepath, lic_Answer)
                Else
                    File.WriteAllText(answerfilepath, "*InvalidSyntax*")
                End If
                Exit Sub
            End If

            Dim libtext As String = OK_VBA_Password()
            ' All fields are parsed in order inside one Try. The first missing line or bad number
            ' stops parsing silently and leaves later fields at their defaults: empty strings, 0
            ' and False.
            Try
                iCode = lines(1)
                iActivateKey = CLng(lines(2))
                AppPath = lines(3)
                iTrialDays = lines(4)
                iTrialMode = CInt(lines(5))
                iTrialLimit = CInt(lines(6))
                iAlternativeMessage1 = lines(7)
                iAlternativeMessage2 = lines(8)
                iAlternativeMessage3 = lines(9)
                If lines(10) <> "" Then IsPurchaseTrial = (lines(10).Substring(0, 1) = "T") ' If we detect "T" at first character, it's True
                If lines(11) <> "" Then IsNotNetwork = (lines(11).Substring(0, 1) = "T") ' If we detect "T" at first character, it's True
            Catch ex As Exception
            End Try

            Dim l_Option As New LicenseOptions
            l_Option.ProductName = ProductName
            l_Option.iCode = iCode
            ' An empty AppPath line falls back to this executable's folder.
            If AppPath = vbNullString Then
                l_Option.AppPath = My.Application.Info.DirectoryPath
            Else
                l_Option.AppPath = AppPath
            End If
            ' iTrialDays must parse as a Version such as 1.2.3; an empty or malformed value throws
            ' here and the outer handler shows the message.
            l_Option.ProductVersion = New Version(iTrialDays)

            l_Option.TrialMode = iTrialMode
            ' TrialLimit and the alternative messages are assigned only when supplied, so
            ' LicenseOptions keeps its own defaults for 0 and empty values.
            If iTrialLimit > 0 Then
                l_Option.TrialLimit = iTrialLimit
            End If

            If iAlternativeMessage1 <> "" Then l_Option.AlternativeMessage1 = iAlternativeMessage1
            If iAlternativeMessage2 <> "" Then l_Option.AlternativeMessage2 = iAlternativeMessage2
            If iAlternativeMessage3 <> "" Then l_Option.AlternativeMessage3 = iAlternativeMessage3
            l_Option.IsPurchasedTrial = IsPurchaseTrial
            l_Option.NoNetworkLicense = IsNotNetwork

            Try

                Dim this_license As License = License.NewLicense(l_Option, MyPasswords.const_Password)

                If iActivateKey > 0 Then
                    ' The placeholder makes the answer file exist even if EnterActivationKey
                    ' throws, since the inner Catch swallows that.
                    File.WriteAllText(answerfilepath, "... ... ...")
                    this_license.EnterActivationKey("", iActivateKey)
                End If
                ' The answer is the time-based value when Licensed returns
                ' MyPasswords.const_Licensed. It is the same value prefixed with "T" when only
                ' CheckLicenseOrTrial does, and "FALSE" otherwise.
                If this_license.Licensed(False, False, True) = MyPasswords.const_Licensed Then
                    File.WriteAllText(answerfilepath, libtext)
                Else
                    If this_license.CheckLicenseOrTrial(True, 0, True) = MyPasswords.const_Licensed Then
                        File.WriteAllText(answerfilepath, "T" + libtext)
                    Else
                        File.WriteAllText(answerfilepath, "FALSE")
                    End If
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Application.Info.ProductName)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Weights the local month, day, hour and minute; e.g. month 3, day 10, hour 14, minute 5 give
    ''' 21 + 130 + 518 + 265 = 934. The value changes every minute, so the same request answers
    ''' differently in different minutes.
    ''' </summary>
    Private Shared Function OK_VBA_Password() As String

        Dim iMonth, iDay, iHours, iMinutes As Integer
        Dim myDate As Date = Date.Now
        iMonth = myDate.Month
        iDay = myDate.Day
        iHours = myDate.Hour
        iMinutes = myDate.Minute

        Dim total As Integer = (7 * iMonth) + (13 * iDay) + (37 * iHours) + (53 * iMinutes)
        Return total.ToString
    End Function


End Class
