' Carries the options for License.NewLicense, which copies the version, path, trial mode, trial
' limit and purchased-trial flag onto a product's store entry when the entry is new or AppPath is
' not Nothing.
Namespace XProtocol

    Public Class LicenseOptions

        Public Property ProductName As String
        Public Property iCode As String
        Public Property AppPath As String
        Public Property ProductVersion As Version
        Public Property TrialMode As Integer
        ''' <summary>Days that the trial runs from the product's first check.</summary>
        Public Property TrialLimit As Integer = 30
        Public Property AlternativeMessage1 As String
        Public Property AlternativeMessage2 As String
        Public Property AlternativeMessage3 As String
        Public Property IsPurchasedTrial As Boolean
        Public Property NoNetworkLicense As Boolean

    End Class

End Namespace
