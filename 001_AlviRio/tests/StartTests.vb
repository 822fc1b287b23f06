''' <summary>The start without arguments, the 99e... text, the network licence and the purchase trial.</summary>
Public Class StartTests

    <Fact>
    Public Sub No_arguments_open_the_activate_apps_window_with_the_stored_products()
        Dim name As String = UniqueName("Listed")
        AddProduct(name, "C1", New Version(2, 1))
        ' With no arguments Main opens the Activate Apps window for every product, and Ui records
        ' its title and rows.
        Ui.Run(Sub() md_Main.Main(New String() {}))
        Dim window As String = Assert.Single(Ui.Windows)
        Assert.StartsWith("AlviRio - Activate Apps: ", window)
        ' AddProduct gives a path but records no first check, so the product is listed as Trial
        ' not started.
        Assert.Contains(name & "/2.1/C1/Trial not started", window)
    End Sub

    <Fact>
    Public Sub A_key_entered_in_the_window_is_refused_and_recorded()
        Dim name As String = UniqueName("Keyed")
        Dim keyed As License = AddProduct(name, "K1", New Version(1, 0))
        Ui.Run(Sub()
                   ' The form is built directly with the product name, so only that product is
                   ' listed, and it is selected.
                   Dim window As New ActivateAppsForm(False, name)
                   window.Show()
                   ' The single FlowLayoutPanel is the key panel, which holds exactly one TextBox
                   ' and one Button.
                   window.Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of TextBox)().Single().Text = "987654"
                   ' PerformClick runs the handler at once; its message box is answered by the Ui
                   ' timer.
                   window.Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of Button)().Single().PerformClick()
               End Sub)
        Assert.Equal({"The activation key was refused."}, Ui.Messages)
        Assert.Equal("Refused", Ui.Product(name).@State)
        ' A refused key leaves Licensed empty, because only the Activated state counts.
        Assert.Equal("", keyed.Licensed(False, False, True))
    End Sub

    <Fact>
    Public Sub Text_for_99e_is_stored_encrypted_then_the_window_opens()
        Dim text As String = UniqueName("text")
        Ui.Run(Sub() md_Main.Main(New String() {"99ba735497e4ebfd5fe11d94ea438d9d", text}))
        ' Encrypt gives the same output for the same text and password, so encrypting the text
        ' again must equal the stored setting.
        Assert.Equal(BrettCrypto.Encrypt(text, "<ENCRYPTION_PASSWORD>"), Setting("99ba735497e4ebfd5fe11d94ea438d9d"))
        Assert.NotEqual(text, Setting("99ba735497e4ebfd5fe11d94ea438d9d"))
        ' After storing the text, Main opens the window as well.
        Assert.Single(Ui.Windows)
    End Sub

    <Fact>
    Public Sub Network_licence_and_purchase_trial_store_their_values()
        Ui.Run(Sub()
                   ' NETWORKLICENSE takes the O address, the P address and the local IP, in that
                   ' order; SETUP_P_TRIAL then takes the owner and the URL.
                   md_Main.Main(New String() {"NETWORKLICENSE", "licences.example:5000", "portal.example:5001", "local-host-name"})
                   md_Main.Main(New String() {"SETUP_P_TRIAL", "Owner Ltd", "https://shop.example/buy"})
               End Sub)
        Assert.Equal("licences.example:5000", Setting("NetworkLicenseOAddress"))
        Assert.Equal("portal.example:5001", Setting("NetworkLicensePAddress"))
        Assert.Equal("local-host-name", Setting("NetworkLicenseLocalIP"))
        Assert.Equal("Owner Ltd", Setting("PurchaseTrialOwner"))
        Assert.Equal("https://shop.example/buy", Setting("PurchaseTrialUrl"))
        ' No messages means both jobs stored their values without an error being shown.
        Assert.Empty(Ui.Messages)
    End Sub

End Class
