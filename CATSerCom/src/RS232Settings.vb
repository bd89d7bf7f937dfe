' Lets the user choose a serial port, baud rate and slave address for a shared RS232 object, test
' each choice against the device, and search all ports and rates automatically. Show or ShowDialog
' copies the caller's options into fields, and the Load event then runs Initialize, which reads
' stored settings, may open a timeout dialog, and checks the radio buttons that match the object's
' port and rate. Once initialisationFinished is set, checking a baud button runs
' TestCOMAtSettings, which writes port and rate into the object and probes for the device.
' AutoDetect follows the same path by checking buttons in turn. On closing, the selections are
' saved when saveChanges is set, and otherwise the stored settings are read back; boolean fields
' such as autodetectStop, autodetectLaeuft and slaveadressenEingelesen coordinate the handlers.
Imports System.ComponentModel

Public Class RS232Settings

    ''' <summary>
    ''' Set by Show or ShowDialog before the form loads; Initialize, the test, the auto-detect and
    ''' the save paths all read and write port, rate and slave address directly on this object.
    ''' </summary>
    Dim RS232Instanz As CAT.SerCom.RS232
    Private Const numberOfPorts = 4
    ''' <summary>
    ''' Used in the title and status texts; TestCOMAtSettings may replace it with the device's
    ''' reported name or with deviceNameShort.
    ''' </summary>
    Dim deviceName As String
    ''' <summary>
    ''' Passed to LookForDevice, and compared with the fourth field of an RTY reply during
    ''' AutoDetect.
    ''' </summary>
    Dim deviceNameShort As String
    Dim availableCOMPorts(5) As Boolean


    '########################################################################
    '# Public functions
    '########################################################################

    ''' <summary>
    ''' Switches the form to a simple view with only the serial port settings and a slave address selection.
    ''' </summary>
    Public Sub SetSimpleView()
        ' Hides the multi-device slave list and shows a plain address combo instead; it runs
        ' before the form is shown, so RS232Instanz must already be set.
        cmbSlaveAddressesAndNames.Visible = False
        chkSlaveAddressesAndNames.Visible = False
        lblSlaveAddressAndDeviceName.Visible = False
        txtDeviceCount.Visible = False
        lblDeviceCount.Visible = False
        btnSaveAndClose2.Visible = True
        'Windows Vista :) bug workaround
        Me.Size = Me.MinimumSize
        lblSlaveAddress.Visible = True
        cmbSlaveAddresses.Visible = True
        cmbSlaveAddresses.BeginUpdate()
        ' Adds 255 entries, 0 through 254, so each item's index equals its address; the next step
        ' relies on that and needs SlaveAddress in 0..254.
        For j As Integer = 0 To 255 - 1
            cmbSlaveAddresses.Items.Add(j)
        Next
        cmbSlaveAddresses.SelectedIndex = RS232Instanz.SlaveAddress
        cmbSlaveAddresses.EndUpdate()
    End Sub

    ''' <summary>
    ''' Set CheckedChanged Eventhandle for radiobuttons
    ''' </summary>
    Public Sub SetBaudCheckedChangedHandles()
        ' The handlers are attached here rather than with Handles so that baud clicks start device
        ' tests only when the caller asked for communication checks.
        AddHandler Baud0.CheckedChanged, AddressOf Baud_CheckedChanged
        AddHandler Baud1.CheckedChanged, AddressOf Baud_CheckedChanged
        AddHandler Baud2.CheckedChanged, AddressOf Baud_CheckedChanged
        AddHandler Baud3.CheckedChanged, AddressOf Baud_CheckedChanged
        AddHandler Baud4.CheckedChanged, AddressOf Baud_CheckedChanged
        AddHandler Baud5.CheckedChanged, AddressOf Baud_CheckedChanged
        AddHandler Baud6.CheckedChanged, AddressOf Baud_CheckedChanged
        AddHandler Baud7.CheckedChanged, AddressOf Baud_CheckedChanged
    End Sub

    ''' <summary>
    ''' Shows the form and returns to caller immediately.
    ''' </summary>
    ''' <param name="instanceOfRS232">An instance of the RS232 class.</param>
    ''' <param name="deviceName">Name of the device.</param>
    ''' <param name="deviceNameShort">Short name of the device used in response to '&lt;slaveAddr&gt;, RTY,1’.
    ''' Set deviceNameShort = deviceName if both are identical. Used for checking a device is found on rs232 during auto detect mode.</param>
    ''' <param name="ProgramNameWhichUsesSerCom">Used for asking if another program uses the serial port.</param>
    ''' <param name="readWriteRS232SettingsWithRegistryInsteadOfXML">Read and wrieRS232Settings with Registry or XML.</param>
    ''' <param name="doReadWriteSettings">Read and write settings.</param>
    ''' <param name="doCheckDeviceCommunication">Check if device is present at handed over serial port setting. Start autodetect.</param>
    ''' <param name="simpleView">Simple view with only the serial port settings, but no timeout settings.</param>
    Public Overloads Sub Show(ByVal instanceOfRS232 As CAT.SerCom.RS232,
                    Optional ByVal deviceName As String = "",
                    Optional ByVal deviceNameShort As String = "",
                    Optional ByVal ProgramNameWhichUsesSerCom As String = "Unknown program name",
                    Optional ByVal readWriteRS232SettingsWithRegistryInsteadOfXML As Boolean = True,
                    Optional ByVal doReadWriteSettings As Boolean = True,
                    Optional ByVal doCheckDeviceCommunication As Boolean = True,
                    Optional ByVal simpleView As Boolean = False)
        ' These fields must be set before Me.Show, because the Load event (and so Initialize)
        ' fires during Show and reads them.
        Me.deviceNameShort = deviceNameShort
        Me.deviceName = deviceName
        RS232Instanz = instanceOfRS232
        _readWriteRS232SettingsWithRegistryInsteadOfXML = readWriteRS232SettingsWithRegistryInsteadOfXML
        _doReadWriteSettings = doReadWriteSettings
        _simpleView = simpleView
        ' This makes sure that the None-Modal form does not show up in the taskbar
        Dim _ExternalForm As System.Windows.Forms.Form
        ' The object's previous external form is kept and put back once Show returns, so the swap
        ' lasts only while the form is first shown and loaded.
        _ExternalForm = RS232Instanz._ExternalForm
        RS232Instanz._ExternalForm = Me

        ' A missing name, an empty name, or the placeholder text "SerCom - Unknown device name"
        ' all count as no name; the same test recurs in the status messages.
        If deviceName Is Nothing OrElse deviceName.Equals("") OrElse deviceName.Equals("SerCom - Unknown device name") Then
            Me.Text = "Communication settings"
        Else
            Me.Text = "Communication settings for " & deviceName
        End If

        ' Without communication checks, the auto-detect button is hidden, and
        ' COMPort_CheckedChanged then leaves the baud selection alone when the port changes.
        If doCheckDeviceCommunication Then
            SetBaudCheckedChangedHandles()
        Else
            btnAutoDetectOrStop.Visible = False
        End If

        If simpleView Then
            SetSimpleView()
        End If

        Me.Enabled = True
        ' Load fires here and runs Initialize; with simpleView False, this opens the timeout
        ' dialog modally before the form appears.
        Me.Show()
        RS232Instanz._ExternalForm = _ExternalForm
    End Sub

    ''' <summary>
    ''' Shows the form without returning to caller until it is closed.
    ''' </summary>
    ''' <param name="instanceOfRS232">An instance of the RS232 class.</param>
    ''' <param name="deviceName">Name of the device.</param>
    ''' <param name="deviceNameShort">Short name of the device used in response to '&lt;slaveAddr&gt;, RTY,1’.
    ''' Set deviceNameShort = deviceName if both are identical. Used for checking a device is found on rs232 during auto detect mode.</param>
    ''' <param name="programNameWhichUsesSerCom">Used for asking if another program uses the serial port.</param>
    ''' <param name="readWriteRS232SettingsWithRegistryInsteadOfXML">Read and wrieRS232Settings with Registry or XML.</param>
    ''' <param name="doReadWriteSettings">Read and write settings.</param>
    ''' <param name="doCheckDeviceCommunication">Check if device is present at handed over serial port setting. Start autodetect.</param>
    ''' <param name="simpleView">Simple view with only the serial port settings, but no timeout settings.</param>
    Public Overloads Sub ShowDialog(ByVal instanceOfRS232 As CAT.SerCom.RS232,
                                    Optional ByVal deviceName As String = "",
                                    Optional ByVal deviceNameShort As String = "",
                                    Optional ByVal programNameWhichUsesSerCom As String = "Unknown program name",
                                    Optional ByVal readWriteRS232SettingsWithRegistryInsteadOfXML As Boolean = True,
                                    Optional ByVal doReadWriteSettings As Boolean = True,
                                    Optional ByVal doCheckDeviceCommunication As Boolean = True,
                                    Optional ByVal simpleView As Boolean = False)

        ' Same preparation as Show, but without the external-form swap, and the call blocks until
        ' the form is closed.
        Me.deviceNameShort = deviceNameShort
        Me.deviceName = deviceName
        RS232Instanz = instanceOfRS232
        _readWriteRS232SettingsWithRegistryInsteadOfXML = readWriteRS232SettingsWithRegistryInsteadOfXML
        _doReadWriteSettings = doReadWriteSettings
        _simpleView = simpleView

        If deviceName Is Nothing OrElse deviceName.Equals("") OrElse deviceName.Equals("SerCom - Unknown device name") Then
            Me.Text = "Communication settings"
        Else
            Me.Text = "Communication settings for " & deviceName
        End If

        If doCheckDeviceCommunication Then
            SetBaudCheckedChangedHandles()
        Else
            btnAutoDetectOrStop.Visible = False
        End If

        If simpleView Then
            SetSimpleView()
        End If

        Me.Enabled = True
        ' Calls the base parameterless ShowDialog; by the time it returns, the Closing handler has
        ' either saved the settings or read them back.
        Me.ShowDialog()
    End Sub


    '########################################################################
    '# Events
    '########################################################################

    Private Sub RS232Settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialize()
    End Sub

    Private Sub RS232Settings_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Disabled first so that no click can start another test or save while the closing work
        ' runs.
        btnAutoDetectOrStop.Enabled = False
        btnCancel.Enabled = False
        btnSaveAndClose.Enabled = False
        btnSaveAndClose2.Enabled = False

        ' TestCOMAtSettings writes port and rate into RS232Instanz while the user tries settings.
        ' Without saving, the stored settings are read back so those test values are dropped,
        ' unless the caller asked that no settings be read or written.
        If saveChanges = True Then
            SaveChangesToXmlOrRegistry()
        ElseIf _doReadWriteSettings Then
            If _readWriteRS232SettingsWithRegistryInsteadOfXML Then
                RS232Instanz.ReadRS232SettingsFromRegistry()
            Else
                Try
                    ' Do not read from file again if file does not exist
                    If RS232Instanz.CheckIfRS232SettingsXMLFileExists Then RS232Instanz.ReadRS232SettingsFromXML()
                Catch ex As RS232Exception.GeneralApplicationException
                    'File not found exception
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Save changes to xml file or registry according to value of public variable _readWriteRS232SettingsWithRegistryInsteadOfXML.
    ''' With doReadWriteSettings False the values are only applied to RS232Instanz.
    ''' </summary>
    Private Sub SaveChangesToXmlOrRegistry()
        ' A port above 3 is parsed by dropping the first three characters, for example "COM12"
        ' gives 12.
        If rbtnPort1.Checked Then RS232Instanz.COMPort = 1
        If rbtnPort2.Checked Then RS232Instanz.COMPort = 2
        If rbtnPort3.Checked Then RS232Instanz.COMPort = 3
        If rbtnPortHigher3.Checked Then RS232Instanz.COMPort = CInt(cmbPortHigher3.Text.Remove(0, 3))

        ' Baud0 through Baud7 map in order to 1200 through 115200, the same order as baudTable; if
        ' no button is checked, COMBaudRate keeps the last tested value.
        If Baud0.Checked Then RS232Instanz.COMBaudRate = CAT.SerCom.RS232.BaudRateValue.Baud_1200
        If Baud1.Checked Then RS232Instanz.COMBaudRate = CAT.SerCom.RS232.BaudRateValue.Baud_2400
        If Baud2.Checked Then RS232Instanz.COMBaudRate = CAT.SerCom.RS232.BaudRateValue.Baud_4800
        If Baud3.Checked Then RS232Instanz.COMBaudRate = CAT.SerCom.RS232.BaudRateValue.Baud_9600
        If Baud4.Checked Then RS232Instanz.COMBaudRate = CAT.SerCom.RS232.BaudRateValue.Baud__19200
        If Baud5.Checked Then RS232Instanz.COMBaudRate = CAT.SerCom.RS232.BaudRateValue.Baud__38400
        If Baud6.Checked Then RS232Instanz.COMBaudRate = CAT.SerCom.RS232.BaudRateValue.Baud__57600
        If Baud7.Checked Then RS232Instanz.COMBaudRate = CAT.SerCom.RS232.BaudRateValue.Baud___115200

        ' Only the simple view takes the address from here; in the full view, the slave list
        ' handler writes SlaveAddress directly on selection.
        If cmbSlaveAddresses.Visible Then RS232Instanz.SlaveAddress = CInt(cmbSlaveAddresses.Text)

        If _doReadWriteSettings AndAlso _readWriteRS232SettingsWithRegistryInsteadOfXML Then
            RS232Instanz.WriteRS232SettingsIntoRegistry()
        ElseIf _doReadWriteSettings Then
            RS232Instanz.WriteRS232SettingsIntoXML()
        End If

    End Sub

    Private Sub ButtonCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        'The form is closed with the dialog result set to "Cancel.       
        Me.Close()
    End Sub

    Public Sub ButtonAutoDetectOrStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAutoDetectOrStop.Click
        ' The button's text acts as the state: "Auto detect device" means idle, any other text
        ' means a run is in progress.
        If Me.btnAutoDetectOrStop.Text.Equals("Auto detect device") Then
            ' autodetectLaeuft is still False at this point, so this also disables the button; the
            ' next lines re-enable it so the user can stop the run.
            ForAutoDetectButtonsEnabled = False
            Me.btnAutoDetectOrStop.Text = "STOP detection"
            Me.btnAutoDetectOrStop.Enabled = True
            Me.btnAutoDetectOrStop.BackColor = Color.FromArgb(255, 121, 121)
            Me.btnCancel.Enabled = False
            Me.btnSaveAndClose.Enabled = False

            ' Runs synchronously and returns only after a device is found, every port and rate has
            ' been tried, or autodetectStop has been set.
            AutoDetect()
            ' Cleared here so the next run does not stop at once.
            autodetectStop = False

            Me.btnAutoDetectOrStop.Text = "Auto detect device"
            ' AutoDetect has reset autodetectLaeuft by now, so this re-enables the button together
            ' with the frames.
            ForAutoDetectButtonsEnabled = True
            Me.btnAutoDetectOrStop.BackColor = System.Drawing.SystemColors.Control
            Me.btnCancel.Enabled = True
            Me.btnSaveAndClose.Enabled = True
        Else
            ' AutoDetect's loops check this flag before each step; the button stays disabled until
            ' the run ends.
            autodetectStop = True
            Me.btnAutoDetectOrStop.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The save buttons set no DialogResult, so they don't close the form before this handler marks
    ''' the changes; Close gives the result Cancel, so the result does not tell save from cancel.
    ''' The actual saving happens in the Closing handler.
    ''' </summary>
    Public Sub Close_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSaveAndClose.Click, btnSaveAndClose2.Click
        saveChanges = True
        Me.Close()
    End Sub

    Private Sub COMPort_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbtnPort1.CheckedChanged, rbtnPort2.CheckedChanged, rbtnPort3.CheckedChanged, rbtnPortHigher3.CheckedChanged
        ' Clears the rate so that picking a rate afterwards always fires a fresh test on the new
        ' port; during Initialize, this is why the rate is checked after the port.
        If Me.btnAutoDetectOrStop.Visible = True Then
            Baud0.Checked = False
            Baud1.Checked = False
            Baud2.Checked = False
            Baud3.Checked = False
            Baud4.Checked = False
            Baud5.Checked = False
            Baud6.Checked = False
            Baud7.Checked = False
        End If
    End Sub

    Private Sub Baud_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Baud As System.Windows.Forms.RadioButton = CType(eventSender, System.Windows.Forms.RadioButton)
        ' CheckedChanged fires both for the button being unchecked and for the one being checked,
        ' so only the checked one tests; initialisationFinished keeps Initialize's own checks from
        ' starting tests.
        If Baud.Checked = True And initialisationFinished = True Then
            ' Disables the controls so no other selection can start while the blocking test runs.
            ForAutoDetectButtonsEnabled = False
            TestCOMAtSettings()
            ForAutoDetectButtonsEnabled = True
        End If
    End Sub

    Private Sub SlaveAddressComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSlaveAddressesAndNames.SelectedIndexChanged
        ' The flag is False while UpdateSlaveAddressComboBox refills the list, so the selections
        ' made there do not overwrite SlaveAddress.
        If slaveadressenEingelesen = True Then
            ForAutoDetectButtonsEnabled = False
            Dim auswahl As String = cmbSlaveAddressesAndNames.Text
            If auswahl <> "" Then
                ' Splitting on the characters space and dash makes the address the first field,
                ' for example "5 - Meter" gives "5", and "0 - all devices" gives 0.
                Dim teile() As String = auswahl.Split(" - ".ToCharArray())
                RS232Instanz.SlaveAddress = CInt(teile(0))
            End If
            ForAutoDetectButtonsEnabled = True
        End If
    End Sub

    '########################################################################
    '# Private functions
    '########################################################################
    Dim initialisationFinished As Boolean = False
    Dim slaveadressenEingelesen As Boolean = False
    Dim autodetectStop As Boolean = False
    ''' <summary>
    ''' While True, ForAutoDetectButtonsEnabled leaves the auto-detect button alone, so the STOP
    ''' button stays usable during tests started by AutoDetect.
    ''' </summary>
    Dim autodetectLaeuft As Boolean = False
    ''' <summary>
    ''' Holds the result of the last probe; TestCOMAtSettings sets it and AutoDetect's loops read it
    ''' to stop.
    ''' </summary>
    Dim geraetGefunden As Boolean = False
    Dim saveChanges As Boolean = False
    Private _readWriteRS232SettingsWithRegistryInsteadOfXML As Boolean = True ' Use registry by default
    ''' <summary>
    ''' Index i matches BaudI and the baudIndex used by AutoDetect and CheckTheRadioButtons.
    ''' </summary>
    Dim baudTable() As Integer = {1200, 2400, 4800, 9600, 19200, 38400, 57600, 115200}
    Private _doReadWriteSettings As Boolean
    Private _simpleView As Boolean

    ''' <summary>
    ''' Initialize the form with the RS232-settings which were loaded during instantiation of the RS232 class
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Initialize()
        ' When reading is enabled, the stored settings replace whatever the caller put on
        ' RS232Instanz; the XML file is read only if it exists.
        If _doReadWriteSettings Then
            If _readWriteRS232SettingsWithRegistryInsteadOfXML Then
                RS232Instanz.ReadRS232SettingsFromRegistry()
            Else
                If RS232Instanz.CheckIfRS232SettingsXMLFileExists Then
                    Try
                        RS232Instanz.ReadRS232SettingsFromXML()
                    Catch ex As RS232Exception.GeneralApplicationException
                        'File not found exception
                    End Try
                End If
            End If
        End If


        If Not _simpleView Then
            ' The timeout dialog edits the same RS232 object, and it is closed before any port or
            ' rate is checked.
            Dim timeOutSettings As New RS232TimeOutSettings(RS232Instanz)
            timeOutSettings.ShowDialog()
        End If


        Dim port As String
        Dim correct_COM_Set As Boolean

        ' COM1 to COM3 each enable their own radio button; every other port name goes into the
        ' combo, whose text ends on the last such port unless one matches the stored port.
        For Each port In My.Computer.Ports.SerialPortNames
            Select Case port
                Case "COM1"
                    rbtnPort1.Enabled = True
                    If RS232Instanz.COMPort = 1 Then
                        rbtnPort1.Checked = True
                        correct_COM_Set = True
                    End If
                Case "COM2"
                    rbtnPort2.Enabled = True
                    If RS232Instanz.COMPort = 2 Then
                        rbtnPort2.Checked = True
                        correct_COM_Set = True
                    End If
                Case "COM3"
                    rbtnPort3.Enabled = True
                    If RS232Instanz.COMPort = 3 Then
                        rbtnPort3.Checked = True
                        correct_COM_Set = True
                    End If
                Case Else
                    rbtnPortHigher3.Enabled = True
                    cmbPortHigher3.Enabled = True
                    cmbPortHigher3.Items.Add(port)
                    cmbPortHigher3.Text = port

                    ' Compares text, for example a COMPort of 7 gives "COM7".
                    If "COM" & RS232Instanz.COMPort = port Then
                        rbtnPortHigher3.Checked = True
                        cmbPortHigher3.Text = port
                        correct_COM_Set = True
                    End If

            End Select
        Next

        ' If the stored port is not present, the first listed port is selected; with no ports at
        ' all, nothing is checked.
        If Not correct_COM_Set Then
            If My.Computer.Ports.SerialPortNames.Count > 0 Then
                port = My.Computer.Ports.SerialPortNames.Item(0)
                Select Case port
                    Case "COM1"
                        rbtnPort1.Checked = True
                        correct_COM_Set = True
                    Case "COM2"
                        rbtnPort2.Checked = True
                        correct_COM_Set = True
                    Case "COM3"
                        rbtnPort3.Checked = True
                        correct_COM_Set = True
                    Case Else
                        rbtnPortHigher3.Checked = True
                        cmbPortHigher3.Text = port
                        correct_COM_Set = True
                End Select
            End If
        End If


        ' A stored rate that is not in baudTable leaves every baud button unchecked.
        If CInt(RS232Instanz.COMBaudRate) = baudTable(0) Then
            Baud0.Checked = True
        ElseIf CInt(RS232Instanz.COMBaudRate) = baudTable(1) Then
            Baud1.Checked = True
        ElseIf CInt(RS232Instanz.COMBaudRate) = baudTable(2) Then
            Baud2.Checked = True
        ElseIf CInt(RS232Instanz.COMBaudRate) = baudTable(3) Then
            Baud3.Checked = True
        ElseIf CInt(RS232Instanz.COMBaudRate) = baudTable(4) Then
            Baud4.Checked = True
        ElseIf CInt(RS232Instanz.COMBaudRate) = baudTable(5) Then
            Baud5.Checked = True
        ElseIf CInt(RS232Instanz.COMBaudRate) = baudTable(6) Then
            Baud6.Checked = True
        ElseIf CInt(RS232Instanz.COMBaudRate) = baudTable(7) Then
            Baud7.Checked = True
        End If

        ' Set only now, so the checks above did not start device tests.
        initialisationFinished = True
        statusBox.Text = ""
    End Sub

    ''' <summary>
    ''' Checking a baud button that was unchecked raises CheckedChanged and so a test, which is how
    ''' AutoDetect probes; a button that is already checked raises nothing, and a baudIndex outside
    ''' 0..7 changes nothing.
    ''' </summary>
    Private Sub CheckTheRadioButtons(ByVal comPort As Integer, ByVal baudIndex As Integer)
        If comPort = 1 Then rbtnPort1.Checked = True
        If comPort = 2 Then rbtnPort2.Checked = True
        If comPort = 3 Then rbtnPort3.Checked = True
        If comPort > 3 Then
            rbtnPortHigher3.Checked = True
            cmbPortHigher3.Text = "COM" & comPort
        End If

        If baudIndex = 0 Then Baud0.Checked = True
        If baudIndex = 1 Then Baud1.Checked = True
        If baudIndex = 2 Then Baud2.Checked = True
        If baudIndex = 3 Then Baud3.Checked = True
        If baudIndex = 4 Then Baud4.Checked = True
        If baudIndex = 5 Then Baud5.Checked = True
        If baudIndex = 6 Then Baud6.Checked = True
        If baudIndex = 7 Then Baud7.Checked = True

    End Sub

    Private WriteOnly Property ForAutoDetectButtonsEnabled() As Boolean
        Set(ByVal value As Boolean)
            ' While auto-detect runs, the button keeps the state set by the click handler; the
            ' other controls follow the value.
            If autodetectLaeuft = False Then btnAutoDetectOrStop.Enabled = value
            cmbSlaveAddressesAndNames.Enabled = value
            PortFrame.Enabled = value
            BaudRateFrame.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Loops over ports in SerialPortNames order and, within each port, over rate indices 0 to 7;
    ''' each rate is tested through the baud handler fired by CheckTheRadioButtons.
    ''' </summary>
    Private Sub AutoDetect()
        Dim portnumber As Integer = 0
        Dim comport As Integer
        Dim baudIndex As Integer = 0
        geraetGefunden = False
        autodetectLaeuft = True
        cmbSlaveAddressesAndNames.Items.Clear()
        ' Unchecked so that checking it below fires a test even when the lowest rate was checked.
        Baud0.Checked = False

        ' Stops at the end of the port list, on a stop request, or once a device has been found.
        While portnumber < My.Computer.Ports.SerialPortNames.Count And autodetectStop = False And geraetGefunden = False
            ' A port name such as "COM4" gives 4.
            comport = CInt(My.Computer.Ports.SerialPortNames.Item(portnumber).Remove(0, 3))
            ' This call checks the port and rate index 0, firing the first test; the inner loop's
            ' call for index 0 then finds the button already checked and raises no second test.
            CheckTheRadioButtons(comport, baudIndex)

            While baudIndex <= 7 And autodetectStop = False And geraetGefunden = False
                RS232Instanz.SlaveAddress = 0
                CheckTheRadioButtons(comport, baudIndex)

                ' Only when a successful test has filled the slave list with more than one entry
                ' is an RTY query sent at address 0 (for example "0,RTY,1"), and the fourth reply
                ' field compared with deviceNameShort.
                If cmbSlaveAddressesAndNames.Items.Count > 1 Then
                    Dim antwort() As String = RS232Instanz.SendCmdAndGetHS_Split(CStr(RS232Instanz.SlaveAddress) & ",RTY,1")
                    If antwort(3) = deviceNameShort Then
                        geraetGefunden = True
                    End If
                End If

                ' The index advances only on failure, so after a find the loop ends with the
                ' buttons left on the working setting.
                If geraetGefunden = False Then
                    baudIndex += 1
                End If
            End While

            baudIndex = 0
            portnumber += 1
        End While
        autodetectLaeuft = False
        ' On success, the status text written by TestCOMAtSettings stays as it is.
        If geraetGefunden = False Then
            If deviceName Is Nothing OrElse deviceName.Equals("") OrElse deviceName.Equals("SerCom - Unknown device name") Then
                statusBox.Text = "Error: Device not found on RS232!"
            Else
                statusBox.Text = "Error: Device '" & deviceName & "' not found on RS232!"
            End If
        End If
    End Sub

    Private Sub TestCOMAtSettings()
        Dim comPort As Integer
        ' If no port button is checked, comPort stays 0; if no baud button is checked, baud keeps
        ' its default value of 0.
        If rbtnPort1.Checked Then
            comPort = 1
        ElseIf rbtnPort2.Checked Then
            comPort = 2
        ElseIf rbtnPort3.Checked Then
            comPort = 3
        ElseIf rbtnPortHigher3.Checked Then
            comPort = CInt(cmbPortHigher3.Text.Remove(0, 3))
        End If

        Dim baud As CAT.SerCom.RS232.BaudRateValue
        If Baud0.Checked = True Then
            baud = CAT.SerCom.RS232.BaudRateValue.Baud_1200
        ElseIf Baud1.Checked = True Then
            baud = CAT.SerCom.RS232.BaudRateValue.Baud_2400
        ElseIf Baud2.Checked = True Then
            baud = CAT.SerCom.RS232.BaudRateValue.Baud_4800
        ElseIf Baud3.Checked = True Then
            baud = CAT.SerCom.RS232.BaudRateValue.Baud_9600
        ElseIf Baud4.Checked = True Then
            baud = CAT.SerCom.RS232.BaudRateValue.Baud__19200
        ElseIf Baud5.Checked = True Then
            baud = CAT.SerCom.RS232.BaudRateValue.Baud__38400
        ElseIf Baud6.Checked = True Then
            baud = CAT.SerCom.RS232.BaudRateValue.Baud__57600
        ElseIf Baud7.Checked = True Then
            baud = CAT.SerCom.RS232.BaudRateValue.Baud___115200
        End If

        statusBox.Text = "Trying COM" & comPort & ", at " & baud & " baud"
        ' The tested values stay on the object after the test; the Closing handler drops them
        ' unless the user saves.
        RS232Instanz.COMPort = comPort
        RS232Instanz.COMBaudRate = baud
        ' The address is kept and restored at the end, so the probe address does not stick; with
        ' internal RS485, an address of 0 is replaced by 1, and that 1 is what gets restored.
        Dim statAnzeigeAlt As Integer = RS232Instanz.SlaveAddress

        If Not RS232Instanz.DeviceWithInternalRS485Communication Then
            RS232Instanz.SlaveAddress = 0
        Else
            If RS232Instanz.SlaveAddress = 0 Then
                RS232Instanz.SlaveAddress = 1
                statAnzeigeAlt = 1
            End If
        End If

        'Has to get the exception before we check if geraetgefunden=True. Otherwise information box will be opened after selecting a device
        Try
            RS232Instanz.ClearBuffer(2, 100, False)
            ' Reset before the probe so that an RS232Exception leaves the result False.
            geraetGefunden = False

            geraetGefunden = CBool(RS232Instanz.LookForDevice(deviceNameShort))
        Catch ex As RS232Exception
        End Try
        If geraetGefunden Then
            ' The slave list is refreshed only when its checkbox is checked.
            If chkSlaveAddressesAndNames.Checked Then
                UpdateSlaveAddressComboBox()
            End If
            Beep()
            'Resets deviceName. Needed if SerCom is used by a program but later by another one.
            If deviceName Is Nothing OrElse deviceName.Equals("") OrElse deviceName.Equals("SerCom - Unknown device name") Then
                deviceName = RS232Instanz.DeviceName
                txtDeviceCount.Text = RS232Instanz.NumberOfDevices.ToString
            Else
                deviceName = deviceNameShort
            End If
            statusBox.Text = "Success!" & vbNewLine & "Device '" & deviceName & "' found on COM" & comPort & ", at " & baud & " baud"
        Else
            ' On failure the list and the count are cleared, so AutoDetect's check for more than
            ' one entry fails.
            cmbSlaveAddressesAndNames.Items.Clear()
            txtDeviceCount.Text = 0
            If deviceName Is Nothing OrElse deviceName.Equals("") OrElse deviceName.Equals("SerCom - Unknown device name") Then
                statusBox.Text = "Error: Device not found on COM" & comPort & ", at " & baud & " baud"
            Else
                deviceName = deviceNameShort
                statusBox.Text = "Error: Device '" & deviceName & "' not found on COM" & comPort & ", at " & baud & " baud"
            End If
        End If

        RS232Instanz.SlaveAddress = statAnzeigeAlt

    End Sub
    Private Sub UpdateSlaveAddressComboBox()
        Dim counteritems As Integer = 0
        slaveadressenEingelesen = False
        ' Each row is one device, with the address in column 0 and the name in column 1.
        Dim SAandNames As String(,) = RS232Instanz.GetSlaveAddressAndNameOfDevices

        cmbSlaveAddressesAndNames.BeginUpdate()

        cmbSlaveAddressesAndNames.Items.Clear()
        ' Without internal RS485, the "0 - all devices" entry comes first and shifts each device's
        ' index by one, hence the +1 below.
        If Not RS232Instanz.DeviceWithInternalRS485Communication Then
            cmbSlaveAddressesAndNames.Items.Add("0 - all devices")
        End If

        If SAandNames Is Nothing Then
            txtDeviceCount.Text = "0"
        Else
            Dim andernGeraetzahl As Integer = SAandNames.GetLength(0)
            txtDeviceCount.Text = andernGeraetzahl.ToString
            While andernGeraetzahl > counteritems
                cmbSlaveAddressesAndNames.Items.Add(SAandNames(counteritems, 0) & " - " & SAandNames(counteritems, 1))
                ' Selects the entry whose address equals the current SlaveAddress and whose name
                ' contains deviceNameShort.
                If CInt(SAandNames(counteritems, 0)) = RS232Instanz.SlaveAddress And InStr(SAandNames(counteritems, 1), deviceNameShort) <> 0 Then
                    If Not RS232Instanz.DeviceWithInternalRS485Communication Then
                        cmbSlaveAddressesAndNames.SelectedIndex = counteritems + 1
                    Else
                        cmbSlaveAddressesAndNames.SelectedIndex = counteritems
                    End If
                End If
                counteritems += 1
            End While
        End If
        ' Without internal RS485, falls back to "0 - all devices" when no device matched.
        If (Not RS232Instanz.DeviceWithInternalRS485Communication) And cmbSlaveAddressesAndNames.SelectedIndex = -1 Then
            cmbSlaveAddressesAndNames.SelectedIndex = 0
        End If
        cmbSlaveAddressesAndNames.DropDownStyle = ComboBoxStyle.DropDownList
        cmbSlaveAddressesAndNames.EndUpdate()
        ' From here on, user selections in the list write SlaveAddress.
        slaveadressenEingelesen = True
    End Sub

    Private Sub cmbPorts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPortHigher3.SelectedIndexChanged

    End Sub

    Private Sub chkSlaveAddressesAndNames_CheckedChanged(sender As Object, e As EventArgs) Handles chkSlaveAddressesAndNames.CheckedChanged
        ' Before initialisation ends, checking the box only marks the list for refresh on the next
        ' successful test.
        If initialisationFinished And chkSlaveAddressesAndNames.Checked Then
            UpdateSlaveAddressComboBox()
        End If
    End Sub
End Class
