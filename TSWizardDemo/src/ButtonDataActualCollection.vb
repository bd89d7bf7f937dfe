Namespace Global.CAT.Diff15.CounterDiff15Develop

    ''' <summary>
    ''' The patient data a wizard collects, and when it was saved.
    ''' </summary>
    Public Class ButtonDataActualCollection
        Public Property LastName As String = ""
        Public Property FirstName As String = ""
        Public Property DateOfBirth As Date
        Public Property PatientID As String = ""
        Public Property Gender As String = ""
        Public Property [Operator] As String = ""
        Public Property Remarks As String = ""
        Public Property RecordDate As Date
        Public Property RecordTime As Date
    End Class

End Namespace
