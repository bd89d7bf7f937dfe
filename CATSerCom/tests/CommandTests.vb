Imports CAT.SerCom

Public Class CommandTests

    ''' <summary>
    ''' Two plain devices on COM3 at 9600 baud, addresses 1 and 2, both named Diff15. Without the
    ''' "extended" field no checksum is expected, and a successful RTY answer carries the device
    ''' name.
    ''' </summary>
    Private Const TwoDevices As String = "COM3,9600,1,Diff15;COM3,9600,2,Diff15"

    <Fact>
    Public Sub ACommandToAllDevicesGetsEveryHandshakeInEachForm()
        Using rs232 As RS232 = Devices.Connect(TwoDevices, 3, 2)
            ' Address 0 reaches every device, and the devices answer in their configured order. So
            ' All gets both handshakes and Single gets only the first, from address 1. RTY with
            ' exactly one parameter is OK.
            Assert.Equal(New String() {"1,RTY,OK,Diff15", "2,RTY,OK,Diff15"}, rs232.SendCmdAndGetHS_All("0,RTY,1"))
            Assert.Equal("1,RTY,OK,Diff15", rs232.SendCmdAndGetHS_Single("0,RTY,1"))
            ' Split cuts the handshake at its commas, and Part takes index 2 of those same fields,
            ' which is the return code.
            Assert.Equal(New String() {"2", "RTY", "OK", "Diff15"}, rs232.SendCmdAndGetHS_Split("2,RTY,1"))
#Disable Warning BC40008
            Assert.Equal("OK", rs232.SendCmdAndGetHS_Part("2,RTY,1", 2))
#Enable Warning BC40008
            ' The parameter list is the fields after the return code, here only the device name.
            Assert.Equal("Command executed, no error" & vbCrLf & "Parameterlist: Diff15" & vbCrLf & "Handshake: 1,RTY,OK,Diff15", rs232.SendCmdAndGetHS_ReturnCode("1,RTY,1"))
            ' WC1 with one parameter is OK and is handed on to the AUX port. No device sits there,
            ' so only the plain handshake comes back. It has no name, since the command is not
            ' RTY.
            Assert.Equal("1,WC1,OK", rs232.SendCmdAndGetHS_Exception("1,WC1,65"))
            Assert.Equal("1,WC1,65", rs232.GetLastSentCommand())
        End Using
    End Sub

    <Fact>
    Public Sub AnErrorCodeThrowsFromTheExceptionFormAndTheInterpreter()
        Using rs232 As RS232 = Devices.Connect(TwoDevices, 3)
            ' XYZ is no known command, so the device answers "1,XYZ,UC", and the exception message
            ' carries the meaning of UC.
            Dim wrong As Exception = Assert.Throws(Of RS232Exception.WrongAnswerException)(Function() rs232.SendCmdAndGetHS_Exception("1,XYZ"))
            Assert.Contains("Unknown command", wrong.Message)
            Assert.Equal(Devices.ErrorNumber(9), wrong.HResult)
            ' With no fields after the code, the Parameterlist line is left out. Passing True
            ' makes the interpreter throw on a failing code instead of returning the text.
            Assert.Equal("Wrong parameter number" & vbCrLf & "Handshake: 1,RTY,PA", rs232.HandshakeInterpreter("1,RTY,PA"))
            Assert.Throws(Of RS232Exception.WrongAnswerException)(Function() rs232.HandshakeInterpreter("1,RTY,PA", True))
        End Using
    End Sub

    <Fact>
    Public Sub HandshakeInterpretationNamesTheCodeAndTheParameters()
        ' Interpreting a handshake needs no open port, so a bare instance is enough.
        Using rs232 As New RS232()
            Assert.Equal("Command executed, no error" & vbCrLf & "Parameterlist: A,B" & vbCrLf & "Handshake: 5,X,OK,A,B", rs232.HandshakeInterpreter("5,X,OK,A,B"))
            Assert.Equal("No answer!", rs232.HandshakeInterpreter(Nothing))
        End Using
        ' XX is no defined code and falls through to the last, generic text.
        Dim meanings As String() = New String() {"OK", "UC", "PA", "NA", "PR", "PL", "DF", "CS", "XX"}.Select(AddressOf RS232.ReturnCodeInterpreter).ToArray()
        Assert.Equal(New String() {"Command executed, no error", "Unknown command", "Wrong parameter number", "Command is invalid in actual operation mode",
                                   "At least one parameter is out of range", "At least one parameter is too long", "Unknown data format", "Checksum error",
                                   "The return code is not defined. Please contact author"}, meanings)
    End Sub

    <Fact>
    Public Sub NoAnswerAtTheSlaveAddressThrowsOrGivesNothing()
        Using rs232 As RS232 = Devices.Connect(TwoDevices, 3)
            ' No device has address 5, so only the echo comes back and the missing handshake
            ' throws. With ThrowRS232Exceptions off, the same case returns Nothing instead.
            Dim noAnswer As Exception = Assert.Throws(Of RS232Exception.SlaveAddressNoAnswerException)(Function() rs232.SendCmdAndGetHS_All("5,RTY,1"))
            Assert.Equal(Devices.ErrorNumber(3), noAnswer.HResult)
            rs232.ThrowRS232Exceptions = False
            Assert.Null(rs232.SendCmdAndGetHS_All("5,RTY,1"))
        End Using
    End Sub

    <Fact>
    Public Sub AMissingEchoThrowsEchoTimeOut()
        Using rs232 As RS232 = Devices.Connect(TwoDevices, 3)
            ' In raw byte mode no line reaches the queue, so the echo never comes.
            rs232.DoReadChar = True
            ' The missing echo is raised as EchoTimeOutException with its own error number.
            Dim timeOut As Exception = Assert.Throws(Of RS232Exception.EchoTimeOutException)(Function() rs232.SendCmdAndGetHS_All("1,RTY,1"))
            Assert.Equal(Devices.ErrorNumber(1), timeOut.HResult)
        End Using
    End Sub

    <Fact>
    Public Sub AWrongEchoIsResentOnceThenThrows()
        Using rs232 As RS232 = Devices.Connect(TwoDevices, 3)
            Dim sent As New List(Of String)()
            ' A device line that arrives before the echo is read in its place.
            AddHandler rs232.SendingToCOM, Sub(data)
                                               sent.Add(data)
                                               ' Notify queues "2,MEA,OK" each time a command goes
                                               ' out. So the resend meets the same wrong line and
                                               ' fails too.
                                               StandIn.SerialDevices.Notify("COM3", 2, "MEA,OK")
                                           End Sub
            Dim wrong As RS232Exception.EchoWrongException = Assert.Throws(Of RS232Exception.EchoWrongException)(Function() rs232.SendCmdAndGetHS_All("1,RTY,1"))
            Assert.Contains("Echo: 2,MEA,OK", wrong.Message)
            ' After a wrong echo the command is resent once, so it went out twice. With resending
            ' switched off it goes out exactly once.
            Assert.Equal(New String() {"1,RTY,1", "1,RTY,1"}, sent)
            rs232.SendRS232CommandAgainAfterIncorrectAnswer = False
            sent.Clear()
            Assert.Throws(Of RS232Exception.EchoWrongException)(Function() rs232.SendCmdAndGetHS_All("1,RTY,1"))
            Assert.Single(sent)
        End Using
    End Sub

    <Fact>
    Public Sub TheHostSeesTheTrafficAndReadsTheBufferItself()
        Using rs232 As RS232 = Devices.Connect(TwoDevices, 3, 2)
            Dim sent As New List(Of String)()
            Dim received As New List(Of String)()
            AddHandler rs232.SendingToCOM, Sub(data) sent.Add(data)
            ' A locked add, because the port raises DataReceived on its own dispatcher thread,
            ' which need not be the test's thread.
            AddHandler rs232.AnswerFromCOM, Sub(data) SyncLockAdd(received, data)
            ' SendCommand only writes. The test then reads the echo and both answers itself,
            ' waiting up to 300 ms for each.
            rs232.SendCommand("0,RTY,1")
            Assert.Equal("0,RTY,1", rs232.ReadLineFromBufferCOM(300))
            Assert.Equal("1,RTY,OK,Diff15", rs232.ReadLineFromBufferCOM(300))
            Assert.Equal("2,RTY,OK,Diff15", rs232.ReadLineFromBufferCOM(300))
            ' After those three lines nothing more arrives, so the read times out and returns
            ' Nothing.
            Assert.Null(rs232.ReadLineFromBufferCOM(50))
            Assert.Equal(New String() {"0,RTY,1"}, sent)
            ' AnswerFromCOM reports the echo as well as the two answers.
            Assert.Equal(New String() {"0,RTY,1", "1,RTY,OK,Diff15", "2,RTY,OK,Diff15"}, received)
            Assert.Equal("2,RTY,OK,Diff15", rs232.GetLastReceivedAnswer())
            rs232.SendCommand("1,RTY,1")
            ' ClearBuffer drops the echo and the answers of the unread command, so nothing is left
            ' to read.
            rs232.ClearBuffer()
            Assert.Null(rs232.ReadLineFromBufferCOM(50))
        End Using
    End Sub

    <Fact>
    Public Sub BreakStopsSendingAndCutsDelaysShort()
        Using rs232 As RS232 = Devices.Connect(TwoDevices, 3)
            Dim sent As New List(Of String)()
            AddHandler rs232.SendingToCOM, Sub(data) sent.Add(data)
            ' While Break is set, commands are not written at all, and the handshake form returns
            ' Nothing.
            rs232.Break = True
            rs232.SendCommand("1,RTY,1")
            Assert.Null(rs232.SendCmdAndGetHS_All("1,RTY,1"))
            Assert.Empty(sent)
            Dim watch As Stopwatch = Stopwatch.StartNew()
            ' Break cuts the 2000 ms delay short. DelayUnbreakable below waits its full 300 ms
            ' regardless, with 10 ms allowed for timer coarseness.
            rs232.Delay(2000)
            Assert.True(watch.ElapsedMilliseconds < 1000)
            watch.Restart()
            RS232.DelayUnbreakable(300, False)
            Assert.True(watch.ElapsedMilliseconds >= 290)
            rs232.Break = False
            ' Clearing Break makes commands go through and get answers again.
            Assert.Equal("1,RTY,OK,Diff15", rs232.SendCmdAndGetHS_Single("1,RTY,1"))
        End Using
    End Sub

    ''' <summary>
    ''' Locks the list itself, so that adds coming from several threads do not interleave.
    ''' </summary>
    Private Shared Sub SyncLockAdd(ByVal list As List(Of String), ByVal item As String)
        SyncLock list
            list.Add(item)
        End SyncLock
    End Sub

End Class
