' Checks the lower-level pieces directly. BrettCrypto round-trips only with the same password, and
' NewLicense refuses a wrong password without writing to the store. The licence MY file is read
' only when it exists. SharedAssemblyLoadingPatch resolves a listed assembly from a given folder.
Imports System.IO

''' <summary>The rules under the jobs: the cipher, the licence password, the licence MY file and assembly loading.</summary>
Public Class XProtocolTests

    <Fact>
    Public Sub Encryption_round_trips_only_with_its_password()
        Dim secret As String = BrettCrypto.Encrypt("Ünïcode text", "pass-1")
        Assert.NotEqual("Ünïcode text", secret)
        Assert.Equal("Ünïcode text", BrettCrypto.Decrypt(secret, "pass-1"))
        ' ThrowsAny accepts whatever exception the wrongly derived key and IV cause during
        ' decryption.
        Assert.ThrowsAny(Of Exception)(Function() BrettCrypto.Decrypt(secret, "pass-2"))
    End Sub

    <Fact>
    Public Sub Licences_open_only_with_the_licence_password()
        Dim name As String = UniqueName("Guarded")
        Assert.Throws(Of UnauthorizedAccessException)(Function() License.NewLicense(New LicenseOptions With {.ProductName = name, .iCode = "G"}, "guess"))
        ' CheckPassword runs before the store is loaded, so no product entry is written.
        Assert.Null(Ui.Product(name))
    End Sub

    <Fact>
    Public Sub The_licence_MY_file_is_loaded_only_when_it_exists()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllBytes(file, New Byte() {1, 2, 3})
        ' mLicense_MY is shared static state, so it is reset both before and after the checks.
        MyPasswords.mLicense_MY = Nothing
        License.Load_License_MY_FromFile(file & ".missing")
        Assert.Null(MyPasswords.mLicense_MY)
        License.Load_License_MY_FromFile(file)
        Assert.Equal(New Byte() {1, 2, 3}, MyPasswords.mLicense_MY)
        MyPasswords.mLicense_MY = Nothing
    End Sub

    <Fact>
    Public Sub Assemblies_missing_beside_the_program_load_from_the_given_folder()
        Dim folder As String = Path.Combine(Path.GetTempPath(), UniqueName("shared"))
        Directory.CreateDirectory(folder)
        ' The test assembly is copied under another file name; Load finds it through the resolve
        ' handler, but the loaded assembly keeps its own name, AlviRio.Tests.
        IO.File.Copy(GetType(XProtocolTests).Assembly.Location, Path.Combine(folder, "Shared.Tests.dll"))
        SharedAssemblyLoadingPatch.Patch(folder, New String() {"Shared.Tests"})
        Assert.Equal("AlviRio.Tests", Reflection.Assembly.Load("Shared.Tests").GetName().Name)
        ' Not.There is not in the names list, so Resolve returns Nothing and Load throws
        ' FileNotFoundException, which is an IOException.
        Assert.ThrowsAny(Of IOException)(Function() Reflection.Assembly.Load("Not.There"))
    End Sub

End Class
