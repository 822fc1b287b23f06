' Collects shared helpers: fixed strings, plus two properties that append
' MyPasswords.const_Password to a fixed prefix. Network checks return the local IPv4 address or
' test whether a TCP port is in use. Message boxes stay silent in non-interactive sessions, and a
' culture change forces "." as the decimal separator. Further helpers read the system drive's
' volume serial through a kernel32 call, turn strings into keys with two routines, and check for
' administrator rights. None of them keeps state; each call reads the machine or its arguments
' afresh.
Imports System.Net.NetworkInformation
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Security.Cryptography
Imports AlviRio.XProtocol


Module md_Commons
    ''' <summary>
    ''' Computed on every read, so the result follows whatever MyPasswords.const_Password holds at
    ''' that moment.
    ''' </summary>
    Public ReadOnly Property const_I_am_your_dashboard As String
        Get
            Return "18beb6297627ceea604e" + MyPasswords.const_Password
        End Get
    End Property
    Public ReadOnly Property const_CreateActiveStatusLog As String
        Get
            Return "973d2b7b31e58c76" + MyPasswords.const_Password
        End Get
    End Property

    Public Const const_sharedKey As String = "<SHARED_KEY>"
    Public Const const_okValue As String = "A1003264Db93434fA410"
    Public Const const_send_me_a_key = "6545666y54434se354gser54ge454"
    Public Const const_I_am_terminating = "09AWE4638435safa3ew409AUWEFJ"
    Public Const const_can_you_return_all_licenses = "82354SDKIHE09235se340965"
    Public Const const_setting_save_key = "examplesavekey"
    Public Const const_requestData = "008a5a7b86c6458e83d168"
    Public Const const_licensefile = "a4bff9c7f292435bb65d35"
    Public Const const_dashboardCommand = "0abe42a3770b4851998b"


    Public ReadOnly Property const_ActiveStatusLogFileName As String
        Get
            Return "Active Status.log"
        End Get
    End Property
    Public Const const_serverData_MS As String = "023jk32uw20u3lkjnxns"
    Public Const const_serverData_EM As String = "903ajelj239rq23ro9wf"
    Public Const const_serverData_LT As String = "45045bba77924fa19ae1"
    Public Const const_serverData_SL As String = "f602ac3f9e20476fb9bc"
    Public Const const_serverData_EV As String = "83ff2cd6a79943f59f0e"
    Public Const const_serverData_LL As String = "5ds5t435a65f4aaWAE6S"
    Public Const const_serverData_CM As String = "409cc6da526c686q2436"
    Public Const const_serverData_LG As String = "ba35bae36ad843d1972e"
    Public Const const_serverData_LF As String = "2a09qajsdlf2q09uoiw3"

    Public Const const_serverData_Seperator As String = "@@@"

    ''' <summary>
    ''' Returns the first IPv4 unicast address of the first interface that is up, IPv4-capable and
    ''' not loopback, in the order the OS lists interfaces. An up interface with only IPv6 addresses
    ''' is passed over. When nothing matches it returns IPAddress.None, not Nothing, so callers test
    ''' for that.
    ''' </summary>
    Public Function GetLocalIP() As IPAddress
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If nic.OperationalStatus = OperationalStatus.Up AndAlso
               nic.Supports(NetworkInterfaceComponent.IPv4) AndAlso
               nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then

                Dim ipProps As IPInterfaceProperties = nic.GetIPProperties()
                For Each addr As UnicastIPAddressInformation In ipProps.UnicastAddresses
                    If addr.Address.AddressFamily = AddressFamily.InterNetwork Then
                        Return addr.Address
                    End If
                Next
            End If
        Next
        Return IPAddress.None
    End Function


    ''' <summary>
    ''' Returns False when any active TCP connection uses the port as its local port or any TCP
    ''' listener is bound to it. Only TCP is inspected, so a port held by UDP alone counts as
    ''' available. The string is converted for each comparison, and a non-numeric value throws
    ''' InvalidCastException.
    ''' </summary>
    Public Function CheckPortNumberIsAvailable(PortNumber As String) As Boolean
        Dim tcpIpInfo As IPGlobalProperties = IPGlobalProperties.GetIPGlobalProperties
        Dim allConnections As TcpConnectionInformation() = tcpIpInfo.GetActiveTcpConnections
        For Each r In allConnections
            If r.LocalEndPoint.Port = PortNumber Then
                Return False
            End If
        Next
        For Each l In tcpIpInfo.GetActiveTcpListeners
            If l.Port = PortNumber Then
                Return False
            End If
        Next
        Return True
    End Function


    Public ReadOnly Property MessageBoxTitle()
        Get
            Return MyPasswords.AlviRio_Name
        End Get
    End Property
    ''' <summary>
    ''' Does nothing when the process has no interactive desktop, such as under a service, so
    ''' callers can use it unconditionally; with an owner the box is modal to that window.
    ''' </summary>
    Public Sub MessageBoxShow(ByVal msg As String, Optional owner As IWin32Window = Nothing)
        If Environment.UserInteractive = False Then
            Exit Sub
        End If

        If owner Is Nothing = True Then
            MessageBox.Show(msg, MyPasswords.AlviRio_Name)
        Else
            MessageBox.Show(owner, msg, MyPasswords.AlviRio_Name)
        End If
    End Sub


    ''' <summary>
    ''' Builds a writable CultureInfo from the current culture's name and swaps it in only when its
    ''' decimal separator differs. Only the current thread changes, and other settings such as the
    ''' group separator keep the culture's values.
    ''' </summary>
    Public Sub SetDecimalSymbol()
        Dim strRegionSetting As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name
        Dim culture As New System.Globalization.CultureInfo(strRegionSetting)
        If culture.NumberFormat.NumberDecimalSeparator <> "." Then
            culture.NumberFormat.NumberDecimalSeparator = "."
            System.Threading.Thread.CurrentThread.CurrentCulture = culture
        End If
    End Sub

    ''' <summary>
    ''' Defaults to the letter of the drive that holds the system directory, e.g. "C" from
    ''' C:\Windows\system32, and reads that volume's serial. The serial arrives as a signed 32-bit
    ''' value, so it is widened to Long before Math.Abs, which keeps Integer.MinValue from
    ''' overflowing and gives a non-negative result.
    ''' </summary>
    Public Function DriveSerialNumber(Optional ByVal Drive As String = "") As Long

        If Drive = "" Then
            Drive = System.IO.Path.GetPathRoot(Environment.SystemDirectory).Substring(0, 1)
        End If

        Dim sRootPathName As String = Drive & ":\"
        Dim sVolNameBuf As String = Space$(1024)
        Dim iVolNameSize As Integer
        Dim dwSerNum As Integer
        Dim dwMaxCompLen As Integer
        Dim dwFSFlags As Integer
        Dim sFSNameBuf As String = Space$(1024)
        Dim iFSNameSize As Integer

        GetVolumeInformation(sRootPathName, sVolNameBuf, Len(sVolNameBuf), dwSerNum, dwMaxCompLen, dwFSFlags, sFSNameBuf, Len(sFSNameBuf))

        Return Math.Abs(CLng(dwSerNum))
    End Function

    Public Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String,
 ByVal lpVolumeNameBuffer As String,
 ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer,
 ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer,
ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer

    ''' <summary>
    ''' The key is the BrettCrypto.Encrypt output of Text with myCode appended, under a fixed
    ''' password, so its format is whatever that routine produces.
    ''' </summary>
    Public Function KeyGen0(ByVal Text As String,
    ByVal myCode As String) As String

        'correction for lengthy texts
        Dim myPassword As String = "<KEYGEN_PASSWORD>"
        Dim myReturn As String = BrettCrypto.Encrypt(Text & myCode, myPassword)
        Return myReturn
    End Function

    ''' <summary>
    ''' Builds a digit-only key deterministically. E.g. Text "AB" and myCode "X": the sum is
    ''' 1+65²+66² = 8582, and its last three digits, "582", are appended to give "X582". Then
    ''' (8582+88+2) mod 7 = 6, so Text becomes 13^6 &amp; Text &amp; myCode = "4826809ABX582".
    ''' Asc(myCode) never sees an empty string, because the digits were just appended.
    ''' </summary>
    Public Function KeyGen0_Old(ByVal Text As String,
ByVal myCode As String) As String
        Dim myGuid As Integer
        Dim myKey As Integer
        Dim myResult As String = ""
        Dim myChar As String = ""
        Dim myWorkNum As Long
        Dim myWorkLen As Integer

        myWorkNum = 1
        For myGuid = 1 To Len(Text)
            myChar = Mid(Text, myGuid, 1)
            myWorkNum = myWorkNum + (Asc(myChar) ^ 2)
        Next

        'add to the mycode
        myCode = myCode & LTrim(Str(myWorkNum - (myWorkNum \ 1000 * 1000)))

        'modify the text based upon the code
        myWorkNum = myWorkNum + Asc(myCode) + Len(Text)
        myWorkNum = myWorkNum - (myWorkNum \ 7 * 7)
        Text = (13 ^ myWorkNum) & Text & myCode

        'scramble the original text
        For myGuid = 1 To 3
            ' Each pass raises the rotation step by one, so the example above uses steps 7, 8 and
            ' 9.
            myWorkNum = 1 + myWorkNum

            'rearrange the text
            myWorkLen = Len(Text)
            ' Each step rotates the remaining text left by the step size (only while it is longer
            ' than the step), takes its first character and drops it. The taken characters form
            ' the next pass's text, with the same length.
            Do While (myWorkLen > 0)
                Text = SwapchsFor(Text, myWorkNum)
                myResult = myResult & Mid(Text, 1, 1)
                Text = Mid(Text, 2, myWorkLen - 1)
                myWorkLen = Len(Text)
            Loop
            Text = myResult
            myResult = ""
        Next


        'take the first number of the ASC values to make a key
        For myGuid = 1 To Len(Text)
            myChar = Mid(Text, myGuid, 1)
            myWorkNum = (Asc(myChar) ^ 2)
            myChar = CStr(myWorkNum)
            myChar = Mid(myChar, 1, 1)
            myResult = myResult & myChar
        Next


        'return to the user
        Return myResult
    End Function
    ''' <summary>
    ''' Rotates left by number characters, e.g. ("ABCDE", 2) gives "CDEAB"; text no longer than
    ''' number comes back unchanged. Returns Object, which the caller assigns back to a String.
    ''' </summary>
    Private Function SwapchsFor(ByVal Text As String,
        ByVal number As Long) As Object
        Dim myLen As Integer
        Dim myGroup As String
        myLen = Len(Text)
        If myLen > number Then
            myGroup = Mid(Text, 1, number)
            SwapchsFor = Mid(Text, 1 + number, myLen - number) & myGroup
        Else
            SwapchsFor = Text
        End If
    End Function



    ''' <summary>
    ''' Tests the current Windows token for the Administrators role; under UAC a non-elevated
    ''' administrator gets False, because the filtered token lacks the role.
    ''' </summary>
    Function IsAdminElevated() As Boolean
        Dim myWinPrincipal As New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent)
        Return myWinPrincipal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function


End Module
