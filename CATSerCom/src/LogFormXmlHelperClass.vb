''' <summary>
''' Holds log display flags and a maximum answer time as plain public fields.
''' </summary>
Public Class LogFormXmlHelperClass
    Public ShowClockTime As Boolean
    Public ShowLoggingTime As Boolean
    Public IsAutoResetTime As Boolean
    Public IsAutoInsertDateTime As Boolean
    Public AnswerTimeMax As Integer
End Class
