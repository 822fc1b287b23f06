''' <summary>The encrypted product list opens each licence, or deactivates it.</summary>
Public Class ElevateTests

    <Fact>
    Public Sub Elevate_opens_each_licence_of_the_list()
        Dim first As String = UniqueName("First")
        Dim second As String = UniqueName("Second")
        ' Each entry is name|code, entries are separated by semicolons, and the whole list is
        ' encrypted with the licence password.
        Dim list As String = BrettCrypto.Encrypt(first & "|A1;" & second & "|B2", MyPasswords.const_Password)
        ' The job name is the second argument, after 4.3, and the encrypted list is the third.
        Ui.Run(Sub() md_Main.Main(New String() {"4.3", "Elevate", list}))
        Assert.Equal("A1", Ui.Product(first).@Code)
        Assert.Equal("B2", Ui.Product(second).@Code)
        ' An empty message list means every entry opened without an error being shown.
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub Deactivate_removes_the_activation_of_each_licence()
        Dim name As String = UniqueName("Active")
        License.NewLicense(New LicenseOptions With {.ProductName = name, .iCode = "D4", .ProductVersion = New Version(1, 0)}, MyPasswords.const_Password)
        SetProduct(name, "State", "Activated")
        Ui.Run(Sub() md_Main.Main(New String() {"4.3", "Deactivate", BrettCrypto.Encrypt(name & "|D4", MyPasswords.const_Password)}))
        Assert.Null(Ui.Product(name).@State)
    End Sub

    <Fact>
    Public Sub A_list_that_does_not_decrypt_is_reported_once_at_the_end()
        ' This text is valid Base64 but was not produced by Encrypt, so decryption fails and the
        ' error is recorded.
        Ui.Run(Sub() md_Main.Main(New String() {"4.3", "Elevate", "bm90IGVuY3J5cHRlZA=="}))
        Dim message As String = Assert.Single(Ui.Messages)
        Assert.StartsWith("The data could not be decrypted", message)
        ' ShowErrorMessage clears the stored error when it shows it, so a second call shows
        ' nothing.
        Ui.Run(Sub() BrettCrypto.ShowErrorMessage())
        Assert.Empty(Ui.Messages)
    End Sub

End Class
