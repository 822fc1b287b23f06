' Drives the program through a parameter file. A test writes lines into a file in the temp folder,
' passes its name together with an answer file name, and reads back the answer the program writes
' there. Product lines carry the name, code, key, path, version and trial limit. Each answer is
' checked alongside the store entry that the run leaves.
Imports System.IO

''' <summary>The parameter file in the temp folder and the answer file.</summary>
Public Class ParamFileTests

    Private Shared Function DayCode() As String
        Dim now As Date = Date.Now
        ' Combines the current month, day, hour and minute; for example, 3 May at 14:20 gives 7*5
        ' + 13*3 + 37*14 + 53*20 = 35 + 39 + 518 + 1060 = 1652.
        Return (7 * now.Month + 13 * now.Day + 37 * now.Hour + 53 * now.Minute).ToString()
    End Function

    ''' <summary>Writes the parameter file, starts the program with it and returns the answer.</summary>
    Private Shared Function Answer(ByVal ParamArray lines As String()) As String
        Dim paramFile As String = UniqueName("param")
        Dim answerFile As String = UniqueName("answer")
        ' Lines are joined with CR LF.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), paramFile), String.Join(vbCrLf, lines))
        Ui.Run(Sub() md_Main.Main(New String() {paramFile, answerFile, ""}))
        ' The program must delete the parameter file once it has read it.
        Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), paramFile)))
        Return File.ReadAllText(Path.Combine(Path.GetTempPath(), answerFile))
    End Function

    Private Shared Function Product(ByVal name As String, ByVal key As String) As String()
        Return New String() {name, "C7", key, "/opt/app", "3.2.1", "0", "14", "", "", "", "F", "T"}
    End Function

    <Fact>
    Public Sub A_product_in_trial_gets_T_and_the_day_code_until_its_trial_ends()
        Dim name As String = UniqueName("Trial")
        ' The day code is taken both before and after the run, because the minute may change while
        ' it runs.
        Dim before As String = "T" & DayCode()
        Dim trial As String = Answer(Product(name, "0"))
        Assert.Contains(trial, {before, "T" & DayCode()})
        Assert.Equal(Date.Today.ToString("yyyy-MM-dd"), Ui.Product(name).@FirstCheck)
        Assert.Equal("3.2.1", Ui.Product(name).@Version)
        Assert.Equal("14", Ui.Product(name).@TrialLimit)
        ' Moving FirstCheck back 14 days makes TrialDaysLeft 14 - 14 = 0, which ends the trial.
        SetProduct(name, "FirstCheck", Date.Today.AddDays(-14).ToString("yyyy-MM-dd"))
        Assert.Equal("FALSE", Answer(Product(name, "0")))
    End Sub

    <Fact>
    Public Sub An_activated_product_gets_the_day_code_and_a_key_is_refused()
        Dim name As String = UniqueName("Activated")
        Answer(Product(name, "0"))
        SetProduct(name, "State", "Activated")
        Dim before As String = DayCode()
        Assert.Contains(Answer(Product(name, "0")), {before, DayCode()})
        Dim other As String = UniqueName("Keyed")
        ' A key for a product that is still in trial is refused, yet the answer still starts with
        ' T.
        Assert.StartsWith("T", Answer(Product(other, "123456")))
        Assert.Equal("Refused", Ui.Product(other).@State)
    End Sub

    <Fact>
    Public Sub Save_apps_encrypts_the_answer_file_in_place()
        Dim answerFile As String = Path.Combine(Path.GetTempPath(), UniqueName("apps"))
        File.WriteAllText(answerFile, "<Apps><App>One</App></Apps>")
        Dim paramFile As String = UniqueName("param")
        ' SAVE_APPS encrypts the answer file's own content in place with the licence password.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), paramFile), "SAVE_APPS")
        Ui.Run(Sub() md_Main.Main(New String() {paramFile, answerFile, ""}))
        Assert.Equal("<Apps><App>One</App></Apps>", BrettCrypto.Decrypt(File.ReadAllText(answerFile), MyPasswords.const_Password))
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub Keygen_answers_the_key_for_the_password_and_invalid_syntax_otherwise()
        Assert.Equal(md_Commons.KeyGen0("Product", "C9"), Answer("KEYGEN", "Product", "C9", MyPasswords.const_Password))
        ' A wrong password yields *InvalidSyntax* instead of a key.
        Assert.Equal("*InvalidSyntax*", Answer("KEYGEN", "Product", "C9", "guess"))
    End Sub

End Class
