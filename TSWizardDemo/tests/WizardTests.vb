Imports TSWizardDemo

Public Class WizardTests

    ''' <summary>
    ''' Sets Text directly, without key events; Find searches nested controls and Single requires
    ''' exactly one match.
    ''' </summary>
    Private Shared Sub Type(ByVal wizardStep As Control, ByVal name As String, ByVal text As String)
        wizardStep.Controls.Find(name, True).Single().Text = text
    End Sub

    <Fact>
    Public Sub Step5ConfirmsWhatStep2NameTook()
        Dim wizard As TSWizards.BaseWizard = Program.CreateWizard()
        Dim nameStep As Step2Name = CType(wizard.GetStep("Step2Name"), Step2Name)
        Dim confirmStep As Step5 = CType(wizard.GetStep("Step5"), Step5)
        ' Showing the form creates its controls and makes the buttons visible, which PerformClick
        ' needs before it raises Click.
        wizard.Show()
        Type(nameStep, "txtLastName", "Doe")
        Type(nameStep, "txtFirstName", "Jane")
        CType(nameStep.Controls.Find("dtpDateOfBirth", True).Single(), DateTimePicker).Value = New Date(1970, 5, 17)
        Type(nameStep, "txtPatientID", "P-42")
        Type(nameStep, "txtGender", "female")
        Type(nameStep, "txtOperator", "Dr. Who")
        Type(nameStep, "txtRemarks", "none")

        ' Next goes to Step2Name's NextStep, expected to be Step5, which lists seven fields and
        ' then a save date and a save time.
        wizard.NextButton.PerformClick()
        Dim list As TSWizards.Controls.BulletList = CType(confirmStep.Controls.Find("itemsPrepared", True).Single(), TSWizards.Controls.BulletList)
        Assert.Same(confirmStep, wizard.CurrentStep)
        Assert.Equal(New String() {"Last Name: Doe", "First Name: Jane", "Date of Birth: " & New Date(1970, 5, 17).ToShortDateString(),
                                   "Patient ID: P-42", "Gender: female", "Operator: Dr. Who", "Remarks: none"}, list.Items.Take(7).ToArray())
        Assert.StartsWith("Save date: ", list.Items(7))
        Assert.StartsWith("Save time: ", list.Items(8))
        Dim firstSave As Date = confirmStep.DataActualCollect.RecordTime

        wizard.BackButton.PerformClick()
        Assert.Same(nameStep, wizard.CurrentStep)
        Type(nameStep, "txtLastName", "Roe")
        ' The pause keeps the second save's RecordTime strictly later than the first despite clock
        ' resolution.
        Threading.Thread.Sleep(20)
        wizard.NextButton.PerformClick()
        ' Still nine items, so revisiting Step5 replaces the list rather than appending to it.
        Assert.Equal(9, list.Items.Count)
        Assert.Equal("Last Name: Roe", list.Items(0))
        Assert.True(confirmStep.DataActualCollect.RecordTime > firstSave)

        ' Finish runs Step5's OnFinish, then sets DialogResult to OK and closes the modeless
        ' wizard, hiding it.
        wizard.FinishButton.PerformClick()
        Assert.Equal(DialogResult.OK, wizard.DialogResult)
        Assert.False(wizard.Visible)
    End Sub

End Class
