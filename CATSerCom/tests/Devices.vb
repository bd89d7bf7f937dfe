Imports CAT.SerCom

''' <summary>
''' Connects an RS232, as a host program does, to the stand-in devices configured for a test.
''' </summary>
Friend Module Devices

    Friend Function Connect(ByVal configuration As String, ByVal port As Integer, Optional ByVal numberOfDevices As Integer = 1) As RS232
        Environment.SetEnvironmentVariable("SERCOM_DEVICES", configuration)
        Dim rs232 As New RS232()
        rs232.COMPort = port
        rs232.COMBaudRate = RS232.BaudRateValue.Baud_9600
        rs232.NumberOfDevices = numberOfDevices
        rs232.EchoTimeOut = 300
        rs232.TimeOutFirstAnswer = 300
        rs232.TimeOutNextAnswer = 200
        Return rs232
    End Function

    ''' <summary>
    ''' A program name of its own, so that the registry keys of one test meet no other test's.
    ''' </summary>
    Friend Function NewProgramName() As String
        Return "SerCom tests " & Guid.NewGuid().ToString("N")
    End Function

    Friend Function ErrorNumber(ByVal offset As Integer) As Integer
        Return RS232Exception.RS232ExceptionStartErrorNo + offset
    End Function

End Module
