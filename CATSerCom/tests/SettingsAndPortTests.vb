Imports CAT.SerCom

Public Class SettingsAndPortTests

    ''' <summary>
    ''' Two Diff15 devices on COM3 at 9600, at addresses 1 and 2.
    ''' </summary>
    Private Const TwoDevices As String = "COM3,9600,1,Diff15;COM3,9600,2,Diff15"

    <Fact>
    Public Sub InitializeReadsTheXmlSettingsBesideTheAssemblyAndFindsTheDevice()
        Using writer As RS232 = Devices.Connect(TwoDevices, 3, 2)
            ' Writes the current settings to RS232Settings.xml beside the assembly, the file that
            ' a new instance reads during Initialize.
            writer.WriteRS232SettingsIntoXML()
        End Using
        Try
            Using rs232 As New RS232()
                Assert.True(rs232.CheckIfRS232SettingsXMLFileExists())
                ' Initialize returns True after reading that file and finding the device, and the
                ' port, rate and device count match what the writer saved.
                Assert.True(rs232.Initialize("SerCom tests", "Diff15", "Diff15", True))
                Assert.Equal(3, rs232.COMPort)
                Assert.Equal(RS232.BaudRateValue.Baud_9600, rs232.COMBaudRate)
                Assert.Equal(2, rs232.NumberOfDevices)
            End Using
        Finally
            ' Several tests share the settings file beside the assembly, so it is deleted whatever
            ' the outcome.
            File.Delete(RS232.GetAssemblyPath(New RS232XmlHelperClass()) & "RS232Settings.xml")
        End Try
    End Sub

    <Fact>
    Public Sub InitializeOnlySettingsWritesTheCurrentValuesOverAnInvalidXmlFile()
        Dim path As String = RS232.GetAssemblyPath(New RS232XmlHelperClass()) & "RS232Settings.xml"
        ' A cut-off document that cannot be read as settings.
        File.WriteAllText(path, "<RS232XmlHelperClass><ComPort>")
        Try
            Using rs232 As New RS232()
                ' InitializeOnlySettings replaces the unreadable file with the instance's current
                ' values, so the file exists again and carries the device name.
                rs232.InitializeOnlySettings("SerCom tests", "Diff15", "", True)
                Assert.True(RS232.CheckIfFileExists("RS232Settings.xml", rs232))
                Dim saved As RS232XmlHelperClass = CType(CAT.XML.ObjectXMLSerializer.Load(New RS232XmlHelperClass(), path), RS232XmlHelperClass)
                Assert.Equal("Diff15", saved.DeviceName)
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub XmlSettingsInAChosenFolderComeBack()
        Dim folder As String = IO.Path.GetTempPath()
        Using rs232 As New RS232()
            rs232.SlaveAddress = 7
            rs232.HistoryDepthOfDataCommunication = 123
            ' A folder and file name of the caller's choosing, and reading the same pair restores
            ' the values in a new instance.
            rs232.WriteRS232SettingsIntoXML(folder, "SerComChosen.xml")
        End Using
        Using rs232 As New RS232()
            rs232.ReadRS232SettingsFromXML(folder, "SerComChosen.xml")
            Assert.Equal(7, rs232.SlaveAddress)
            Assert.Equal(123, rs232.HistoryDepthOfDataCommunication)
        End Using
    End Sub

    <Fact>
    Public Sub RegistrySettingsComeBackWithTheHistoryDepth()
        Dim program As String = Devices.NewProgramName()
        Using rs232 As New RS232()
            rs232.InitializeOnlySettings(program, "Diff15")
            rs232.HistoryDepthOfDataCommunication = 345
            rs232.EchoTimeOut = 4321
            rs232.COMPort = 6
            ' The values written here come back through InitializeOnlySettings under the same
            ' program name.
            rs232.WriteRS232SettingsIntoRegistry()
        End Using
        Using rs232 As New RS232()
            rs232.InitializeOnlySettings(program, "Diff15")
            Assert.Equal(345, rs232.HistoryDepthOfDataCommunication)
            Assert.Equal(4321, rs232.EchoTimeOut)
            Assert.Equal(6, rs232.COMPort)
        End Using
    End Sub

    <Fact>
    Public Sub APortInUseIsReportedUntilItsOwnerChangesPort()
        Using owner As RS232 = Devices.Connect(TwoDevices, 3), other As RS232 = Devices.Connect(TwoDevices, 3)
            Assert.True(owner.OpenCOMPort())
            ' A second instance cannot open a port the first one holds, and the HResult is the
            ' start number plus 11.
            Dim inUse As Exception = Assert.Throws(Of RS232Exception.ComPortInUseException)(Function() other.OpenCOMPort())
            Assert.Equal(Devices.ErrorNumber(11), inUse.HResult)
            ' Changing the owner's COMPort lets go of COM3, so the other instance can open it.
            owner.COMPort = 4
            Assert.True(other.OpenCOMPort())
            other.CloseCOMPort()
            ' With the other instance closed, the owner reopens COM3 through the overload that
            ' takes a port and a rate.
            Assert.True(owner.OpenCOMPort(3, RS232.BaudRateValue.Baud_9600))
        End Using
    End Sub

    <Fact>
    Public Sub APortWithNoDeviceCannotBeOpened()
        Using rs232 As RS232 = Devices.Connect(TwoDevices, 9)
            ' A port with no configured device gives the same exception and number as a port in
            ' use.
            Dim missing As Exception = Assert.Throws(Of RS232Exception.ComPortInUseException)(Function() rs232.OpenCOMPort())
            Assert.Equal(Devices.ErrorNumber(11), missing.HResult)
        End Using
    End Sub

End Class
