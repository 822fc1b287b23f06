''' <summary>The desktop alert and what a click on it opens.</summary>
Public Class NotificationTests

    <Fact>
    Public Sub A_click_on_the_update_alert_opens_the_update_view()
        Dim name As String = UniqueName("Updated")
        AddProduct(name, "U1", New Version(4, 5))
        ' ClickAlert makes the Ui timer click the popup's label once it appears; Ui resets the
        ' flag after that single click.
        Ui.ClickAlert = True
        Ui.Run(Sub() md_Main.Main(New String() {"4.3", "ShowDesktopNotification", "", "New versions"}))
        Dim window As String = Assert.Single(Ui.Windows)
        ' The update view title ends in Updates, and each of its rows shows name/version only.
        Assert.StartsWith("AlviRio - Updates: ", window)
        Assert.Contains(name & "/4.5", window)
    End Sub

    <Fact>
    Public Sub A_click_on_the_activation_alert_opens_the_window_for_its_app_alone()
        Dim name As String = UniqueName("Activate me")
        AddProduct(name, "V2", New Version(1, 0))
        Ui.ClickAlert = True
        Ui.Run(Sub() md_Main.Main(New String() {"4.3", "ShowActivationNotification", "", "Please activate", name}))
        Dim window As String = Assert.Single(Ui.Windows)
        ' Only the named product is listed, with all four columns; it has no FirstCheck, so its
        ' state reads Trial not started.
        Assert.Equal("AlviRio - Activate Apps: " & name & "/1.0/V2/Trial not started", window)
    End Sub

    <Fact>
    Public Sub Without_a_click_the_alert_closes_after_its_seconds_and_nothing_opens()
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Ui.Run(Sub() md_Main.Main(New String() {"4.3", "ShowDesktopNotification", ""}))
        ' With no click the alert closes by itself; the range allows for its display time plus
        ' thread and timer overhead.
        Assert.InRange(watch.Elapsed.TotalSeconds, 6, 20)
        Assert.Empty(Ui.Windows)
    End Sub

End Class
