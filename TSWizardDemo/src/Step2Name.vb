Imports TSWizards

Public Class Step2Name

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills the collection handed in, or a new one when it is Nothing, from the fields and returns
    ''' it.
    ''' </summary>
    Public Function GetDataActual(ByVal dataActualCollect As CAT.Diff15.CounterDiff15Develop.ButtonDataActualCollection) As CAT.Diff15.CounterDiff15Develop.ButtonDataActualCollection
        If dataActualCollect Is Nothing Then
            dataActualCollect = New CAT.Diff15.CounterDiff15Develop.ButtonDataActualCollection()
        End If
        dataActualCollect.LastName = txtLastName.Text
        dataActualCollect.FirstName = txtFirstName.Text
        dataActualCollect.DateOfBirth = dtpDateOfBirth.Value.Date
        dataActualCollect.PatientID = txtPatientID.Text
        dataActualCollect.Gender = txtGender.Text
        dataActualCollect.Operator = txtOperator.Text
        dataActualCollect.Remarks = txtRemarks.Text
        Return dataActualCollect
    End Function

End Class
