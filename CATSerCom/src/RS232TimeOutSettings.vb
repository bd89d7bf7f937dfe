''' <summary>
''' Dialog that edits the device count and addressing options of the RS232 instance passed to its
''' constructor. Load copies the current values into the controls. Save writes them back and
''' recomputes all three timeouts from the device count. Cancel closes the dialog without writing
''' anything.
''' </summary>
<System.Diagnostics.DebuggerDisplay("RS232TimeOutSettings")>
Friend Class RS232TimeOutSettings

    '-----------------------------------------------------------------------------------------------
    'RS232 Instance

    Private WithEvents RS232Instanz As RS232

    Public Sub New(instanceOfRS232 As RS232)
        InitializeComponent()
        RS232Instanz = instanceOfRS232
    End Sub

    Private Sub RS232TimeOutSettings_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub

    Private Sub RS232TimeOutDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iCnt As Integer = 1

        Me.chkUniqueSlaveAddressMode.Checked = RS232Instanz.SingleSlaveAddressMode
        Me.chkDeviceWithInternalRS485.Checked = RS232Instanz.DeviceWithInternalRS485Communication

        NumberOfDevicesComboBox.BeginUpdate()
        For iCnt = 1 To 255
            NumberOfDevicesComboBox.Items.Add(iCnt)
        Next iCnt
        NumberOfDevicesComboBox.EndUpdate()

        ' Item n sits at index n-1, so four devices select index 3; a count outside 1 to 255 has
        ' no matching item.
        NumberOfDevicesComboBox.SelectedIndex = RS232Instanz.NumberOfDevices - 1 'Starts with zero!
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        Dim UserSelectedNumberOfDevices As Integer = CInt(NumberOfDevicesComboBox.Text)
        'Save values at instance of RS232
        RS232Instanz.NumberOfDevices = UserSelectedNumberOfDevices
        ' Each timeout starts again from its Defaults base, so saving twice does not add up; with
        ' 4 devices the echo timeout is 3000+2000=5000, the first answer 2000+1200=3200 and the
        ' next answer 3000+200=3200.
        RS232Instanz.EchoTimeOut = Defaults.EchoTimeOut + (UserSelectedNumberOfDevices * 500)
        RS232Instanz.TimeOutFirstAnswer = Defaults.TimeOutFirstAnswer + (UserSelectedNumberOfDevices * 300)
        RS232Instanz.TimeOutNextAnswer = Defaults.TimeOutNextAnswer + (UserSelectedNumberOfDevices * 50)
        RS232Instanz.SingleSlaveAddressMode = chkUniqueSlaveAddressMode.Checked
        RS232Instanz.DeviceWithInternalRS485Communication = chkDeviceWithInternalRS485.Checked
        Me.Close()
    End Sub

    Private Sub AbbruchButton_Click(sender As Object, e As EventArgs) Handles AbbruchButton.Click
        Me.Close()
    End Sub

End Class
