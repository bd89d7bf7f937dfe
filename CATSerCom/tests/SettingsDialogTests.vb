Imports CAT.SerCom

Public Class SettingsDialogTests

    ''' <summary>
    ''' Answers the time-out dialog, which is found by its type name. The device-count list starts
    ''' at one device, so 2 devices is index 1. The unique-address box is then set and OK closes the
    ''' dialog.
    ''' </summary>
    Private Shared Sub AnswerTimeOutSettings(ByVal numberOfDevices As Integer, ByVal unique As Boolean)
        WhenShown(Function(f) f.GetType().Name = "RS232TimeOutSettings",
                  Sub(dialog)
                      Find(Of ComboBox)(dialog, "NumberOfDevicesComboBox").SelectedIndex = numberOfDevices - 1
                      Find(Of CheckBox)(dialog, "chkUniqueSlaveAddressMode").Checked = unique
                      Click(dialog, "OK")
                  End Sub)
    End Sub

    <Fact>
    Public Sub TheChosenPortAndRateAreTestedAndSavedAsXml()
        ' The settings file beside the assembly, which this test deletes after reading it.
        Dim xmlFile As String = RS232.GetAssemblyPath(New RS232XmlHelperClass()) & "RS232Settings.xml"
        ' The two Diff15 devices answer on COM3 at 1200 and a Scale answers on COM7 at 9600, while
        ' the instance starts on port 1.
        Using rs232 As RS232 = Devices.Connect("COM3,1200,1,Diff15;COM3,1200,2,Diff15;COM7,9600,4,Scale", 1)
            Dim ports As New List(Of Boolean)()
            Dim higherPorts As Object() = Nothing
            Dim status As String = Nothing
            Dim names As Object() = Nothing
            ' This answer is queued first, so the time-out dialog is answered whenever it appears
            ' during the flow. Its effects show in the saved time-outs and the unique mode.
            AnswerTimeOutSettings(2, True)
            WhenShown(Function(f) TypeOf f Is RS232Settings,
                      Sub(dialog)
                          ' Only ports with a configured device are enabled. COM1 and COM2 are
                          ' disabled, COM3 is enabled, and the higher-port list holds COM7 alone.
                          ports.AddRange({"rbtnPort1", "rbtnPort2", "rbtnPort3", "rbtnPortHigher3"}.Select(Function(n) Find(Of RadioButton)(dialog, n).Enabled))
                          higherPorts = Find(Of ComboBox)(dialog, "cmbPortHigher3").Items.Cast(Of Object)().ToArray()
                          Find(Of RadioButton)(dialog, "rbtnPort3").PerformClick()
                          ' Baud0 selects 1200, the rate the devices use here, so the status
                          ' reports them found on COM3 at 1200 baud.
                          Find(Of RadioButton)(dialog, "Baud0").PerformClick()
                          status = Find(Of Label)(dialog, "statusBox").Text
                          ' Checking the box fills the list with an all-devices entry for 0 and
                          ' one entry per address found. Index 2 picks address 2, and that address
                          ' is what gets saved even after the box is cleared.
                          Find(Of CheckBox)(dialog, "chkSlaveAddressesAndNames").Checked = True
                          Dim list As ComboBox = Find(Of ComboBox)(dialog, "cmbSlaveAddressesAndNames")
                          names = list.Items.Cast(Of Object)().ToArray()
                          list.SelectedIndex = 2
                          Find(Of CheckBox)(dialog, "chkSlaveAddressesAndNames").Checked = False
                          Find(Of Button)(dialog, "btnSaveAndClose").PerformClick()
                      End Sub)
            Try
                ' This call stores the choices in the XML file, which is read back below.
                rs232.SettingsShowDialog("Diff15", "Diff15", "SerCom tests", False)
                CheckAnswers()
                Assert.Equal(New Boolean() {False, False, True, True}, ports)
                Assert.Equal(New Object() {"COM7"}, higherPorts)
                Assert.Equal("Success!" & vbNewLine & "Device 'Diff15' found on COM3, at 1200 baud", status)
                Assert.Equal(New Object() {"0 - all devices", "1 - Diff15", "2 - Diff15"}, names)
                Dim saved As RS232XmlHelperClass = CType(CAT.XML.ObjectXMLSerializer.Load(New RS232XmlHelperClass(), xmlFile), RS232XmlHelperClass)
                Assert.Equal(3, saved.ComPort)
                Assert.Equal(RS232.BaudRateValue.Baud_1200, saved.COMBaudRate)
                Assert.Equal(2, saved.SlaveAddress)
                Assert.Equal(2, saved.NumberOfDevices)
                ' After the time-out dialog's answers, the saved time-outs exceed the defaults by
                ' 1000, 600 and 100.
                Assert.Equal(Defaults.EchoTimeOut + 1000, saved.EchoTimeOut)
                Assert.Equal(Defaults.TimeOutFirstAnswer + 600, saved.TimeOutFirstAnswer)
                Assert.Equal(Defaults.TimeOutNextAnswer + 100, saved.TimeOutNextAnswer)
                Assert.True(saved.UniqueSlaveAddressMode)
            Finally
                File.Delete(xmlFile)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AutoDetectFindsTheDeviceAndStopEndsTheWalk()
        Dim program As String = Devices.NewProgramName()
        ' The settings dialog is shown with a visible host form set as ExternalForm.
        Using host As New Form(), rs232 As RS232 = Devices.Connect("COM3,4800,1,Diff15", 3)
            host.Show()
            rs232.ExternalForm = host
            rs232.InitializeOnlySettings(program, "Diff15")
            Dim stopped As String = Nothing
            Dim found As String = Nothing
            Dim foundRate As Boolean
            WhenShown(Function(f) TypeOf f Is RS232Settings,
                      Sub(dialog)
                          Dim autoDetect As Button = Find(Of Button)(dialog, "btnAutoDetectOrStop")
                          ' Registered before the first click: once the button reads STOP
                          ' detection while the walk runs, it is clicked again, which stops the
                          ' walk and leaves the not-found status.
                          WhenShown(Function(f) f Is dialog AndAlso autoDetect.Text = "STOP detection", Sub(d) autoDetect.PerformClick())
                          autoDetect.PerformClick()
                          stopped = Find(Of Label)(dialog, "statusBox").Text
                          ' A second, uninterrupted walk finds the device at 4800 and checks
                          ' Baud2, the button for that rate.
                          autoDetect.PerformClick()
                          found = Find(Of Label)(dialog, "statusBox").Text
                          foundRate = Find(Of RadioButton)(dialog, "Baud2").Checked
                          ' Index 1 of the address list becomes address 1, as the new instance
                          ' below shows.
                          Find(Of ComboBox)(dialog, "cmbSlaveAddresses").SelectedIndex = 1
                          Find(Of Button)(dialog, "btnSaveAndClose2").PerformClick()
                      End Sub)
            ' This call stores the choices under the program name, and there
            ' InitializeOnlySettings reads COM3, 4800 and address 1 back into a new instance.
            rs232.SettingsShowDialog("Diff15", "", program, True, True, True, True)
            CheckAnswers()
            Assert.Equal("Error: Device not found on RS232!", stopped)
            Assert.Equal("Success!" & vbNewLine & "Device 'Diff15' found on COM3, at 4800 baud", found)
            Assert.True(foundRate)
        End Using
        Using rs232 As New RS232()
            rs232.InitializeOnlySettings(program, "Diff15")
            Assert.Equal(3, rs232.COMPort)
            Assert.Equal(RS232.BaudRateValue.Baud_4800, rs232.COMBaudRate)
            Assert.Equal(1, rs232.SlaveAddress)
        End Using
    End Sub

    <Fact>
    Public Sub AutoDetectTestsTheRateThatIsAlreadyChecked()
        ' The device answers only at 1200, and 1200 is already the checked rate, so detection
        ' succeeds on it.
        Using rs232 As RS232 = Devices.Connect("COM3,1200,1,Diff15", 3)
            rs232.COMBaudRate = RS232.BaudRateValue.Baud_1200
            Dim status As String = Nothing
            WhenShown(Function(f) TypeOf f Is RS232Settings,
                      Sub(dialog)
                          Find(Of Button)(dialog, "btnAutoDetectOrStop").PerformClick()
                          status = Find(Of Label)(dialog, "statusBox").Text
                          Find(Of Button)(dialog, "btnCancel").PerformClick()
                      End Sub)
            rs232.SettingsShowDialog("Diff15", "Diff15", Devices.NewProgramName(), True, False, True, True)
            CheckAnswers()
            Assert.Equal("Success!" & vbNewLine & "Device 'Diff15' found on COM3, at 1200 baud", status)
        End Using
    End Sub

    <Fact>
    Public Sub CancelReadsTheSavedValuesBack()
        Dim program As String = Devices.NewProgramName()
        Using rs232 As RS232 = Devices.Connect("COM3,9600,1,Diff15", 3)
            rs232.InitializeOnlySettings(program, "Diff15")
            Dim status As String = Nothing
            WhenShown(Function(f) TypeOf f Is RS232Settings,
                      Sub(dialog)
                          ' Baud0 selects 1200, where the 9600 device does not answer. Cancel then
                          ' restores 9600 from the stored settings.
                          Find(Of RadioButton)(dialog, "Baud0").PerformClick()
                          status = Find(Of Label)(dialog, "statusBox").Text
                          Find(Of Button)(dialog, "btnCancel").PerformClick()
                      End Sub)
            rs232.SettingsShowDialog("", "", program, True, True, True, True)
            CheckAnswers()
            Assert.Equal("Error: Device not found on COM3, at 1200 baud", status)
            Assert.Equal(RS232.BaudRateValue.Baud_9600, rs232.COMBaudRate)
            ' In XML mode with no saved file yet, Cancel has nothing to read back.
            WhenShown(Function(f) TypeOf f Is RS232Settings, Sub(dialog) Find(Of Button)(dialog, "btnCancel").PerformClick())
            rs232.SettingsShowDialog("", "", program, False, True, False, True)
            CheckAnswers()
        End Using
    End Sub

    <Fact>
    Public Sub WithoutReadWriteSettingsTheDialogNeitherStoresNorReadsBack()
        Dim program As String = Devices.NewProgramName()
        Using rs232 As RS232 = Devices.Connect("COM3,9600,1,Diff15", 3)
            rs232.InitializeOnlySettings(program, "Diff15")
            ' The caller's own rate, which is not stored, stays after Cancel.
            rs232.COMBaudRate = RS232.BaudRateValue.Baud_4800
            WhenShown(Function(f) TypeOf f Is RS232Settings, Sub(dialog) Find(Of Button)(dialog, "btnCancel").PerformClick())
            ' This call neither stores nor reads back, so Cancel leaves the caller's 4800 in
            ' place.
            rs232.SettingsShowDialog("", "", program, True, False, False, True)
            CheckAnswers()
            Assert.Equal(RS232.BaudRateValue.Baud_4800, rs232.COMBaudRate)
            WhenShown(Function(f) TypeOf f Is RS232Settings,
                      Sub(dialog)
                          Find(Of RadioButton)(dialog, "Baud0").PerformClick()
                          ' Saving sets 1200 on this instance only, and a new instance under the
                          ' same program name still reads 9600.
                          Find(Of Button)(dialog, "btnSaveAndClose2").PerformClick()
                      End Sub)
            rs232.SettingsShowDialog("", "", program, True, False, False, True)
            CheckAnswers()
            Assert.Equal(RS232.BaudRateValue.Baud_1200, rs232.COMBaudRate)
        End Using
        Using rs232 As New RS232()
            rs232.InitializeOnlySettings(program, "Diff15")
            Assert.Equal(RS232.BaudRateValue.Baud_9600, rs232.COMBaudRate)
        End Using
    End Sub

    <Fact>
    Public Sub ACallWhileAFormIsHeldShowsAFreshOne()
        Using rs232 As RS232 = Devices.Connect("COM3,9600,1,Diff15", 3)
            ' The form an earlier call still holds, as when a handler calls while the dialog is open.
            Dim held As New RS232Settings()
            ' Reflection puts a form into the private RS232Settings1 field before the call. The
            ' call disposes that form and shows a new one, which is the form the answer below
            ' receives.
            GetType(RS232).GetField("RS232Settings1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(rs232, held)
            Dim fresh As Form = Nothing
            WhenShown(Function(f) TypeOf f Is RS232Settings,
                      Sub(dialog)
                          fresh = dialog
                          Find(Of Button)(dialog, "btnCancel").PerformClick()
                      End Sub)
            rs232.SettingsShowDialog("", "", Devices.NewProgramName(), True, False, False, True)
            CheckAnswers()
            Assert.True(held.IsDisposed)
            Assert.NotNull(fresh)
        End Using
    End Sub

End Class
