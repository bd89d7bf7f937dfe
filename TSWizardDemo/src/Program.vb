Public Module Program

    <STAThread()>
    Sub Main()
        Application.Run(CreateWizard())
    End Sub

    ''' <summary>
    ''' The wizard with its steps registered under the names the steps use for each other.
    ''' </summary>
    Public Function CreateWizard() As TSWizards.BaseWizard
        Dim wizard As New TSWizards.BaseWizard()
        wizard.AddStep("Step2Name", New Step2Name())
        wizard.AddStep("Step5", New Step5())
        Return wizard
    End Function

End Module
