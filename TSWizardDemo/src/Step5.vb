' When the step is shown, it fetches the entered details from the wizard step named "Step2Name"
' and lists them with labels in itemsPrepared. It then stamps the save date and time with the
' current moment and lists those too. The _DataActualCollect field is the shared state, which
' ReadDataActual refills and the DataActualCollect property exposes.
Imports TSWizards

Public Class Step5

    Private _DataActualCollect As CAT.Diff15.CounterDiff15Develop.ButtonDataActualCollection

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnFinish()
        MyBase.OnFinish()
    End Sub

    Private Sub Step5_ShowStep(ByVal sender As Object, ByVal e As TSWizards.ShowStepEventArgs) Handles MyBase.ShowStep
        ' Clearing first keeps repeat visits to this step from duplicating rows.
        itemsPrepared.Items.Clear()

        '------Details read------
        ReadDataActual()

        ' put the answers into the BulletList
        itemsPrepared.Items.Add("Last Name: " & _
                    _DataActualCollect.LastName.ToString)
        itemsPrepared.Items.Add("First Name: " & _
                    _DataActualCollect.FirstName.ToString)
        itemsPrepared.Items.Add("Date of Birth: " & _
                    _DataActualCollect.DateOfBirth.ToShortDateString)
        itemsPrepared.Items.Add("Patient ID: " & _
                    _DataActualCollect.PatientID.ToString)
        itemsPrepared.Items.Add("Gender: " & _
                    _DataActualCollect.Gender.ToString)
        itemsPrepared.Items.Add("Operator: " & _
                    _DataActualCollect.Operator.ToString)
        itemsPrepared.Items.Add("Remarks: " & _
                    _DataActualCollect.Remarks.ToString)

        ' Each show overwrites both stamps, and the two separate Now calls can differ slightly.
        _DataActualCollect.RecordDate = DateTime.Now
        _DataActualCollect.RecordTime = DateTime.Now

        itemsPrepared.Items.Add("Save date: " & _
        _DataActualCollect.RecordDate.ToShortDateString)
        itemsPrepared.Items.Add("Save time: " & _
        _DataActualCollect.RecordTime.ToShortTimeString)
    End Sub

    Private Sub Step5_NextStepChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.NextStepChanged
    End Sub

    Private Function ReadDataActual() As CAT.Diff15.CounterDiff15Develop.ButtonDataActualCollection
        Dim tmpStep2Name As Step2Name = Wizard.GetStep("Step2Name")
        ' The current field is passed in, and whatever GetDataActual returns replaces it.
        _DataActualCollect = tmpStep2Name.GetDataActual(_DataActualCollect)
        Return _DataActualCollect
    End Function

    ''' <summary>
    ''' A value set here is passed to GetDataActual on the next show, which replaces it with that
    ''' call's result.
    ''' </summary>
    Public Property DataActualCollect() As CAT.Diff15.CounterDiff15Develop.ButtonDataActualCollection

        Get
            Return _DataActualCollect
        End Get
        Set(ByVal Value As CAT.Diff15.CounterDiff15Develop.ButtonDataActualCollection)
            _DataActualCollect = Value
        End Set
    End Property

    Private Sub Step5_ResetStep(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResetStep

    End Sub
End Class
