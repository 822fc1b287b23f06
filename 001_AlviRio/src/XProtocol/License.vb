Imports System.Globalization
Imports System.IO
Imports System.Xml.Linq

Namespace XProtocol

    ''' <summary>
    ''' The licences of the products that start this program, kept in a per-user store (one XML file):
    ''' each product that NewLicense opened with its code, version, path, trial settings, the date of
    ''' its first check and its activation state, and the values given to the Set... methods.
    ''' Activations are issued by the maker's licence service, which is not part of this program, so no
    ''' key entered here is ever accepted.
    ''' </summary>
    Public Class License

        Friend Const ActivatedState As String = "Activated"
        Friend Const RefusedState As String = "Refused"
        Private Const DateFormat As String = "yyyy-MM-dd"

        Public Shared Property TemporaryNoNotification As Boolean

        ''' <summary>A blank placeholder for the product logo.</summary>
        Public Shared ReadOnly Property Logo As Image = New Bitmap(64, 64)

        Private ReadOnly mName As String
        Private ReadOnly mCode As String

        Private Sub New(ByVal name As String, ByVal code As String)
            mName = name
            mCode = code
        End Sub

        Friend Shared ReadOnly Property StorePath As String
            Get
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), MyPasswords.AlviRio_Name, "Licenses.xml")
            End Get
        End Property

        Friend Shared Function LoadStore() As XDocument
            If File.Exists(StorePath) Then Return XDocument.Load(StorePath)
            Return New XDocument(New XElement("Licenses"))
        End Function

        Private Shared Sub SaveStore(ByVal store As XDocument)
            Directory.CreateDirectory(Path.GetDirectoryName(StorePath))
            store.Save(StorePath)
        End Sub

        Private Shared Function FindProduct(ByVal store As XDocument, ByVal name As String, ByVal code As String) As XElement
            Return store.Root.Elements("Product").FirstOrDefault(Function(p) p.@Name = name AndAlso p.@Code = code)
        End Function

        Private Shared Sub SetValue(ByVal name As String, ByVal value As String)
            Dim store As XDocument = LoadStore()
            Dim setting As XElement = store.Root.Elements("Setting").FirstOrDefault(Function(s) s.@Name = name)
            If setting Is Nothing Then
                setting = New XElement("Setting", New XAttribute("Name", name))
                store.Root.Add(setting)
            End If
            setting.Value = If(value, "")
            SaveStore(store)
        End Sub

        Private Shared Sub CheckPassword(ByVal password As String)
            If password <> MyPasswords.const_Password Then
                Throw New UnauthorizedAccessException("The licence password is not valid.")
            End If
        End Sub

        Public Shared Sub Load_License_MY_FromFile(ByVal path As String)
            MyPasswords.Load_License_MY_FromFile(path)
        End Sub

        Public Shared Sub Set99e794706fbe4e8a94c6d81e59b34196(ByVal value As String)
            SetValue("99e794706fbe4e8a94c6d81e59b34196", value)
        End Sub

        Public Shared Sub SetNetworkLicenseAddress(ByVal oAddress As String, ByVal pAddress As String, ByVal localIp As String, ByVal licenseMyFile As String)
            SetValue("NetworkLicenseOAddress", oAddress)
            SetValue("NetworkLicensePAddress", pAddress)
            SetValue("NetworkLicenseLocalIP", localIp)
        End Sub

        Public Shared Sub SetPurchaseTrial(ByVal owner As String, ByVal url As String, ByVal password As String, ByVal licenseMyFile As String)
            CheckPassword(password)
            SetValue("PurchaseTrialOwner", owner)
            SetValue("PurchaseTrialUrl", url)
        End Sub

        ''' <summary>
        ''' Opens the licence of a product, adding it to the store. Its version, path and trial settings
        ''' are stored when it is new and whenever the caller gives its path.
        ''' </summary>
        Public Shared Function NewLicense(ByVal options As LicenseOptions, ByVal password As String) As License
            CheckPassword(password)
            Dim store As XDocument = LoadStore()
            Dim product As XElement = FindProduct(store, options.ProductName, options.iCode)
            If product Is Nothing OrElse options.AppPath IsNot Nothing Then
                If product Is Nothing Then
                    product = New XElement("Product", New XAttribute("Name", options.ProductName), New XAttribute("Code", options.iCode))
                    store.Root.Add(product)
                End If
                product.SetAttributeValue("Version", options.ProductVersion)
                product.SetAttributeValue("Path", options.AppPath)
                product.SetAttributeValue("TrialMode", options.TrialMode)
                product.SetAttributeValue("TrialLimit", options.TrialLimit)
                product.SetAttributeValue("PurchaseTrial", options.IsPurchasedTrial)
                SaveStore(store)
            End If
            Return New License(options.ProductName, options.iCode)
        End Function

        Public Function Licensed(ByVal showMessage As Boolean, ByVal checkNetwork As Boolean, ByVal silent As Boolean) As String
            Dim product As XElement = FindProduct(LoadStore(), mName, mCode)
            If product IsNot Nothing AndAlso product.@State = ActivatedState Then Return MyPasswords.const_Licensed
            Return ""
        End Function

        ''' <summary>
        ''' Licensed, or in trial: the trial runs TrialLimit days from the product's first check, which
        ''' the first call records.
        ''' </summary>
        Public Function CheckLicenseOrTrial(ByVal silent As Boolean, ByVal reserved As Integer, ByVal noMessages As Boolean) As String
            If Licensed(False, False, silent) = MyPasswords.const_Licensed Then Return MyPasswords.const_Licensed
            Dim store As XDocument = LoadStore()
            Dim product As XElement = FindProduct(store, mName, mCode)
            If product Is Nothing Then Return ""
            If product.@FirstCheck Is Nothing Then
                product.SetAttributeValue("FirstCheck", Date.Today.ToString(DateFormat, CultureInfo.InvariantCulture))
                SaveStore(store)
            End If
            If TrialDaysLeft(product) > 0 Then Return MyPasswords.const_Licensed
            Return ""
        End Function

        Friend Shared Function TrialDaysLeft(ByVal product As XElement) As Integer
            Dim firstCheck As Date = Date.ParseExact(product.@FirstCheck, DateFormat, CultureInfo.InvariantCulture)
            Return CInt(product.@TrialLimit) - CInt((Date.Today - firstCheck).TotalDays)
        End Function

        ''' <summary>
        ''' Keys are issued and verified by the maker's licence service, which can't be reached from
        ''' here: every key is refused, and the refusal is recorded.
        ''' </summary>
        Public Function EnterActivationKey(ByVal text As String, ByVal key As Long) As Boolean
            Dim store As XDocument = LoadStore()
            Dim product As XElement = FindProduct(store, mName, mCode)
            If product IsNot Nothing AndAlso product.@State <> ActivatedState Then
                product.SetAttributeValue("State", RefusedState)
                SaveStore(store)
            End If
            Return False
        End Function

        Public Sub Deactivate()
            Dim store As XDocument = LoadStore()
            Dim product As XElement = FindProduct(store, mName, mCode)
            If product Is Nothing Then Exit Sub
            product.SetAttributeValue("State", Nothing)
            SaveStore(store)
        End Sub

        Public Shared Sub ActivateApps(ByVal password As String)
            ShowActivateAppsWindow(False, Nothing)
        End Sub

        Public Shared Sub ActivateApps_ShowUpdateOnly(ByVal password As String)
            ShowActivateAppsWindow(True, Nothing)
        End Sub

        Public Shared Sub ActivateApps_ShowApp(ByVal password As String, ByVal app As String)
            ShowActivateAppsWindow(False, app)
        End Sub

        Private Shared Sub ShowActivateAppsWindow(ByVal updateView As Boolean, ByVal app As String)
            Using window As New ActivateAppsForm(updateView, app)
                window.ShowDialog()
            End Using
        End Sub

    End Class

End Namespace
