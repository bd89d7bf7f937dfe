Module Program

    <STAThread()>
    Sub Main()
        Dim wizard As New TSWizards.BaseWizard()
        wizard.AddStep("Step2Name", New Step2Name())
        wizard.AddStep("Step5", New Step5())
        Application.Run(wizard)
    End Sub

End Module
