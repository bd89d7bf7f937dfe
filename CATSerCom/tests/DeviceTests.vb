Imports CAT.SerCom

Public Class DeviceTests

    <Fact>
    Public Sub TheExtendedProtocolIsDetectedAndUsed()
        ' The fifth field, extended, marks the configured device as one that understands the
        ' protocol extension, and the second block below leaves it off to show the opposite
        ' outcome.
        Using rs232 As RS232 = Devices.Connect("COM4,9600,1,Diff15,extended", 4)
            rs232.SlaveAddress = 1
            ' Before detection the plain command is answered with PA, not with the OK answer that
            ' comes once the extension is on.
            Assert.Equal("1,RTY,PA", rs232.SendCmdAndGetHS_Single("1,RTY,1"))
            Assert.True(rs232.CheckIfDeviceHasExtendedProtocol())
            Assert.True(rs232.ExtendedProtocolEnabled)
            ' With the extension enabled, the same text goes out with two numbers appended, as the
            ' next assertion checks, and the device now answers OK with its name.
            Assert.Equal("1,RTY,OK,Diff15", rs232.SendCmdAndGetHS_Single("1,RTY,1"))
            Assert.Matches("^1,RTY,1,\d+,\d+$", rs232.GetLastSentCommand())
        End Using
        Using rs232 As RS232 = Devices.Connect("COM4,9600,1,Diff15", 4)
            rs232.SlaveAddress = 1
            ' A flag set by hand does not survive detection: CheckIfDeviceHasExtendedProtocol
            ' turns it back to False when the device lacks the extension.
            rs232.ExtendedProtocolEnabled = True
            Assert.False(rs232.CheckIfDeviceHasExtendedProtocol())
            Assert.False(rs232.ExtendedProtocolEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheProtocolExtensionCountsTheIndexAndSumsTheCharacters()
        ' No port is needed here. The index counts calls on the same instance. The last field
        ' rises from 66 to 67 as the index digit goes from 1 to 2, which fits a character sum that
        ' includes the index.
        Using rs232 As New RS232()
            Assert.Equal("1,RTY,1,1,66", rs232.AddProtocolExtension("1,RTY,1"))
            Assert.Equal("1,RTY,1,2,67", rs232.AddProtocolExtension("1,RTY,1"))
        End Using
    End Sub

    <Fact>
    Public Sub ABadChecksumIsAnsweredCS()
        Using rs232 As RS232 = Devices.Connect("COM4,9600,1,Diff15,extended", 4)
            ' 67 is one more than the 66 that AddProtocolExtension gives for index 1, so the
            ' extended device answers CS.
            Assert.Equal("1,RTY,CS", rs232.SendCmdAndGetHS_Single("1,RTY,1,1,67"))
        End Using
    End Sub

    <Fact>
    Public Sub DevicesAreFoundWithTheirAddressesAndNames()
        ' Three devices are configured, but the instance opens at 9600 baud. The third device runs
        ' at 1200, so it is not among the answers.
        Using rs232 As RS232 = Devices.Connect("COM3,9600,1,Diff15;COM3,9600,2,Diff15;COM3,1200,3,Diff15", 3, 2)
            Assert.Equal(2, rs232.LookForDevice("Diff15", 0))
            Dim devicesFound As String(,) = rs232.GetSlaveAddressAndNameOfDevices()
            ' Each row holds an address and a device name, both as text.
            Assert.Equal(New String(,) {{"1", "Diff15"}, {"2", "Diff15"}}, devicesFound)
            Dim addresses As Integer() = rs232.LookForSlaveAddresses(False)
            ' Only the first three entries are compared, and the entry after the two found
            ' addresses is 0.
            Assert.Equal(New Integer() {1, 2, 0}, addresses.Take(3).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ADifferentDeviceIsReportedAtAddressZeroAndAtTheSameAddress()
        Using rs232 As RS232 = Devices.Connect("COM3,9600,1,Diff15;COM3,9600,2,Scale", 3, 2)
            ' A Scale answering beside the Diff15 makes a search at address 0 throw the
            ' address-zero exception, with HResult equal to the start number plus 4.
            Dim atZero As Exception = Assert.Throws(Of RS232Exception.DifferentTypeOfDeviceAtSlaveAddressZeroException)(Function() rs232.LookForDevice("Diff15", 0))
            Assert.Equal(Devices.ErrorNumber(4), atZero.HResult)
        End Using
        Using rs232 As RS232 = Devices.Connect("COM3,9600,1,Diff15;COM3,9600,1,Scale", 3, 2)
            Dim atSame As Exception = Assert.Throws(Of RS232Exception.DifferentTypeOfDeviceAtSameSlaveAddressException)(Function() rs232.LookForDevice("Diff15", 1))
            Assert.Equal("Another different type of device is connected at the same slave address.", atSame.Message)
            ' With exceptions turned off, the same search returns 1 instead of throwing.
            rs232.ThrowRS232Exceptions = False
            Assert.Equal(1, rs232.LookForDevice("Diff15", 1))
        End Using
    End Sub

    <Fact>
    Public Sub CommandsAreTunneledToTheDeviceOnTheAuxPort()
        ' The Scale at address 5 is marked aux=1, so it is reached only through the aux port of
        ' the Diff15 at address 1.
        Using rs232 As RS232 = Devices.Connect("COM5,9600,1,Diff15;COM5,9600,5,Scale,aux=1", 5)
            Dim toAux As New List(Of String)()
            Dim fromAux As New Text.StringBuilder()
            ' The handlers record what is forwarded to the aux port and each aux answer with its
            ' host address. The builder is locked since the event may be raised off the test
            ' thread.
            AddHandler rs232.SendingToAux, Sub(data) toAux.Add(data)
            AddHandler rs232.AnswerFromAuxAsOneChar, Sub(address, data)
                                                         SyncLock fromAux
                                                             fromAux.Append(address & ":" & data)
                                                         End SyncLock
                                                     End Sub
            rs232.AuxSlaveAddress = 1
            rs232.CmdTunnelingToAUX = True
            ' With tunneling on and AuxSlaveAddress naming the host, the command for address 5 is
            ' forwarded unchanged and the Scale's answer comes back.
            Assert.Equal("5,RTY,OK,Scale", rs232.SendCmdAndGetHS_Single("5,RTY,1"))
            Assert.Equal("5,RTY,1", toAux(0))
            Assert.StartsWith("1:51:,", fromAux.ToString())
            Assert.Equal("5,XYZ,UC", rs232.SendCmdAndGetHS_Single("5,XYZ", True, 1))
            rs232.AuxBaudRate = RS232.BaudRateValue.Baud_9600
            rs232.SlaveAddress = 1
            ' UpdateAuxBaudRate sends a WCB command to SlaveAddress, here 1, and it carries 3 when
            ' AuxBaudRate is Baud_9600.
            rs232.UpdateAuxBaudRate()
            Assert.Equal("1,WCB,3", rs232.GetLastSentCommand())
        End Using
    End Sub

    <Fact>
    Public Sub TheAuxEncoderSendsFiveCodesAtATimeThenSingleCodes()
        Using rs232 As New RS232()
            ' Each of the seven characters of 5,RTY,1 becomes one code. The first five go out
            ' together in a WC5 command and the two left over each in a WC1, all prefixed with the
            ' address given as the first argument.
            Assert.Equal(New String() {"1,WC5,53,44,82,84,89", "1,WC1,44", "1,WC1,49"}, rs232.AuxCommandEncoder(1, "5,RTY,1"))
        End Using
    End Sub

    <Fact>
    Public Sub ReadyAndErrorNotificationsArePerSlaveAddress()
        Using rs232 As RS232 = Devices.Connect("COM3,9600,1,Diff15;COM3,9600,2,Diff15", 3, 2)
            ' The port is opened first so that unsolicited notifications are received, and each
            ' Delay leaves time for them to arrive.
            rs232.OpenCOMPort()
            StandIn.SerialDevices.Notify("COM3", 2, "MEA,OK,RDY")
            rs232.Delay(100)
            Assert.False(rs232.CheckIfSlaveAddressIsReady(1))
            ' Reading a ready flag consumes it. Address 2 is ready once and then not, and address
            ' 1, never notified, is not ready.
            Assert.True(rs232.CheckIfSlaveAddressIsReady(2))
            Assert.False(rs232.CheckIfSlaveAddressIsReady(2))

            StandIn.SerialDevices.Notify("COM3", 1, "MEA,OK,RDY")
            Dim watch As Stopwatch = Stopwatch.StartNew()
            ' Address 0 waits on any address. The wait ends well inside its 2000 once address 1
            ' reports ready, and it consumes that flag.
            rs232.WaitUntilSlaveAddressIsReadyOrHasError(0, 2000)
            Assert.True(watch.ElapsedMilliseconds < 1500)
            Assert.False(rs232.CheckIfSlaveAddressIsReady(1))

            StandIn.SerialDevices.Notify("COM3", 1, "MEA,OK,ERR")
            rs232.Delay(100)
            ' An ERR notification makes the wait for that address throw, with HResult equal to the
            ' start number plus 8.
            Dim flagged As Exception = Assert.Throws(Of RS232Exception.SlaveAddressErrException)(Sub() rs232.WaitUntilSlaveAddressIsReadyOrHasError(1, 1000))
            Assert.Equal(Devices.ErrorNumber(8), flagged.HResult)

            StandIn.SerialDevices.Notify("COM3", 2, "MEA,OK,RDY")
            StandIn.SerialDevices.Notify("COM3", 2, "MEA,OK,ERR")
            rs232.Delay(100)
            ' The clear drops the flags set just before, so the RDY for address 2 is no longer
            ' reported.
            rs232.CheckIfSlaveAddressIsReady_Clear()
            Assert.False(rs232.CheckIfSlaveAddressIsReady(2))
        End Using
    End Sub

    <Fact>
    Public Sub RawBytesComeBackOneByOne()
        Using rs232 As RS232 = Devices.Connect("COM3,9600,1,Diff15", 3)
            Dim bytes As New List(Of Byte)()
            AddHandler rs232.RawDataFromCOM, Sub(value)
                                                 SyncLock bytes
                                                     bytes.Add(value)
                                                 End SyncLock
                                             End Sub
            ' With DoReadChar on, received bytes are raised one at a time through RawDataFromCOM,
            ' and the list is locked because the event may come from another thread.
            rs232.DoReadChar = True
            Assert.True(rs232.DoReadChar)
            rs232.SendRawData(65)
            rs232.SendRawData(66, False, 1)
            rs232.Delay(200)
            ' Both sent bytes, 65 through the plain overload and 66 through the one with extra
            ' arguments, come back in order as separate events.
            Assert.Equal(New Byte() {65, 66}, bytes)
            rs232.ClearBufferOfRawData()
        End Using
    End Sub

End Class
