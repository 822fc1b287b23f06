' Process entry: patches assembly loading, enables visual styles, runs md_Main2.Main, then calls
' BrettCrypto.ShowErrorMessage.
Imports AlviRio.XProtocol

Module md_Main

    <STAThread()>
    Sub Main(ByVal arg As String())
        SharedAssemblyLoadingPatch.Patch(Nothing, Nothing)
        Application.EnableVisualStyles()
        md_Main2.Main(arg)
        BrettCrypto.ShowErrorMessage()
    End Sub

End Module
