<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RS232Settings
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RS232Settings))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSaveAndClose = New System.Windows.Forms.Button()
        Me.btnSaveAndClose2 = New System.Windows.Forms.Button()
        Me.lbRS232Settings = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDeviceCount = New System.Windows.Forms.TextBox()
        Me.lblDeviceCount = New System.Windows.Forms.Label()
        Me.cmbSlaveAddressesAndNames = New System.Windows.Forms.ComboBox()
        Me.lblSlaveAddressAndDeviceName = New System.Windows.Forms.Label()
        Me.btnAutoDetectOrStop = New System.Windows.Forms.Button()
        Me.PortFrame = New System.Windows.Forms.GroupBox()
        Me.cmbPortHigher3 = New System.Windows.Forms.ComboBox()
        Me.rbtnPortHigher3 = New System.Windows.Forms.RadioButton()
        Me.rbtnPort3 = New System.Windows.Forms.RadioButton()
        Me.rbtnPort2 = New System.Windows.Forms.RadioButton()
        Me.rbtnPort1 = New System.Windows.Forms.RadioButton()
        Me.BaudRateFrame = New System.Windows.Forms.GroupBox()
        Me.Baud0 = New System.Windows.Forms.RadioButton()
        Me.Baud6 = New System.Windows.Forms.RadioButton()
        Me.Baud7 = New System.Windows.Forms.RadioButton()
        Me.Baud5 = New System.Windows.Forms.RadioButton()
        Me.Baud4 = New System.Windows.Forms.RadioButton()
        Me.Baud3 = New System.Windows.Forms.RadioButton()
        Me.Baud2 = New System.Windows.Forms.RadioButton()
        Me.Baud1 = New System.Windows.Forms.RadioButton()
        Me.statusBox = New System.Windows.Forms.Label()
        Me.cmbSlaveAddresses = New System.Windows.Forms.ComboBox()
        Me.lblSlaveAddress = New System.Windows.Forms.Label()
        Me.chkSlaveAddressesAndNames = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PortFrame.SuspendLayout()
        Me.BaudRateFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSaveAndClose, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(293, 198)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(94, 90)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Location = New System.Drawing.Point(3, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 32)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.Text = "Cancel"
        '
        'btnSaveAndClose
        '
        Me.btnSaveAndClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnSaveAndClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSaveAndClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAndClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAndClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSaveAndClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSaveAndClose.Location = New System.Drawing.Point(3, 41)
        Me.btnSaveAndClose.Name = "btnSaveAndClose"
        Me.btnSaveAndClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSaveAndClose.Size = New System.Drawing.Size(80, 41)
        Me.btnSaveAndClose.TabIndex = 22
        Me.btnSaveAndClose.Text = "Save and  Close"
        Me.btnSaveAndClose.UseVisualStyleBackColor = False
        '
        'btnSaveAndClose2
        '
        Me.btnSaveAndClose2.BackColor = System.Drawing.SystemColors.Control
        Me.btnSaveAndClose2.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSaveAndClose2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAndClose2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAndClose2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSaveAndClose2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSaveAndClose2.Location = New System.Drawing.Point(296, 10)
        Me.btnSaveAndClose2.Name = "btnSaveAndClose2"
        Me.btnSaveAndClose2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSaveAndClose2.Size = New System.Drawing.Size(80, 40)
        Me.btnSaveAndClose2.TabIndex = 23
        Me.btnSaveAndClose2.Text = "Save and  Close"
        Me.btnSaveAndClose2.UseVisualStyleBackColor = False
        Me.btnSaveAndClose2.Visible = False
        '
        'lbRS232Settings
        '
        Me.lbRS232Settings.AutoSize = True
        Me.lbRS232Settings.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lbRS232Settings.Location = New System.Drawing.Point(12, 9)
        Me.lbRS232Settings.Name = "lbRS232Settings"
        Me.lbRS232Settings.Size = New System.Drawing.Size(217, 31)
        Me.lbRS232Settings.TabIndex = 34
        Me.lbRS232Settings.Text = "RS232 Settings"
        Me.lbRS232Settings.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(15, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Status"
        '
        'txtDeviceCount
        '
        Me.txtDeviceCount.Enabled = False
        Me.txtDeviceCount.Location = New System.Drawing.Point(271, 16)
        Me.txtDeviceCount.Name = "txtDeviceCount"
        Me.txtDeviceCount.Size = New System.Drawing.Size(48, 20)
        Me.txtDeviceCount.TabIndex = 32
        '
        'lblDeviceCount
        '
        Me.lblDeviceCount.Location = New System.Drawing.Point(327, 11)
        Me.lblDeviceCount.Name = "lblDeviceCount"
        Me.lblDeviceCount.Size = New System.Drawing.Size(48, 30)
        Me.lblDeviceCount.TabIndex = 31
        Me.lblDeviceCount.Text = "Device count"
        '
        'cmbSlaveAddressesAndNames
        '
        Me.cmbSlaveAddressesAndNames.Location = New System.Drawing.Point(35, 16)
        Me.cmbSlaveAddressesAndNames.Name = "cmbSlaveAddressesAndNames"
        Me.cmbSlaveAddressesAndNames.Size = New System.Drawing.Size(100, 21)
        Me.cmbSlaveAddressesAndNames.TabIndex = 29
        '
        'lblSlaveAddressAndDeviceName
        '
        Me.lblSlaveAddressAndDeviceName.Location = New System.Drawing.Point(143, 12)
        Me.lblSlaveAddressAndDeviceName.Name = "lblSlaveAddressAndDeviceName"
        Me.lblSlaveAddressAndDeviceName.Size = New System.Drawing.Size(112, 28)
        Me.lblSlaveAddressAndDeviceName.TabIndex = 30
        Me.lblSlaveAddressAndDeviceName.Text = "Slave address and device name"
        '
        'btnAutoDetectOrStop
        '
        Me.btnAutoDetectOrStop.BackColor = System.Drawing.SystemColors.Control
        Me.btnAutoDetectOrStop.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAutoDetectOrStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAutoDetectOrStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAutoDetectOrStop.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAutoDetectOrStop.Location = New System.Drawing.Point(223, 200)
        Me.btnAutoDetectOrStop.Name = "btnAutoDetectOrStop"
        Me.btnAutoDetectOrStop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAutoDetectOrStop.Size = New System.Drawing.Size(64, 80)
        Me.btnAutoDetectOrStop.TabIndex = 25
        Me.btnAutoDetectOrStop.Text = "Auto detect device"
        Me.btnAutoDetectOrStop.UseVisualStyleBackColor = False
        '
        'PortFrame
        '
        Me.PortFrame.BackColor = System.Drawing.SystemColors.Control
        Me.PortFrame.Controls.Add(Me.cmbPortHigher3)
        Me.PortFrame.Controls.Add(Me.rbtnPortHigher3)
        Me.PortFrame.Controls.Add(Me.rbtnPort3)
        Me.PortFrame.Controls.Add(Me.rbtnPort2)
        Me.PortFrame.Controls.Add(Me.rbtnPort1)
        Me.PortFrame.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PortFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PortFrame.Location = New System.Drawing.Point(15, 56)
        Me.PortFrame.Name = "PortFrame"
        Me.PortFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PortFrame.Size = New System.Drawing.Size(120, 128)
        Me.PortFrame.TabIndex = 26
        Me.PortFrame.TabStop = False
        Me.PortFrame.Text = "Port"
        '
        'cmbPortHigher3
        '
        Me.cmbPortHigher3.FormattingEnabled = True
        Me.cmbPortHigher3.Location = New System.Drawing.Point(33, 94)
        Me.cmbPortHigher3.Name = "cmbPortHigher3"
        Me.cmbPortHigher3.Size = New System.Drawing.Size(68, 21)
        Me.cmbPortHigher3.TabIndex = 8
        Me.cmbPortHigher3.Text = "COM4"
        '
        'rbtnPortHigher3
        '
        Me.rbtnPortHigher3.BackColor = System.Drawing.SystemColors.Control
        Me.rbtnPortHigher3.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbtnPortHigher3.Enabled = False
        Me.rbtnPortHigher3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbtnPortHigher3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnPortHigher3.Location = New System.Drawing.Point(16, 96)
        Me.rbtnPortHigher3.Name = "rbtnPortHigher3"
        Me.rbtnPortHigher3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbtnPortHigher3.Size = New System.Drawing.Size(14, 16)
        Me.rbtnPortHigher3.TabIndex = 7
        Me.rbtnPortHigher3.UseVisualStyleBackColor = False
        '
        'rbtnPort3
        '
        Me.rbtnPort3.BackColor = System.Drawing.SystemColors.Control
        Me.rbtnPort3.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbtnPort3.Enabled = False
        Me.rbtnPort3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbtnPort3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnPort3.Location = New System.Drawing.Point(16, 72)
        Me.rbtnPort3.Name = "rbtnPort3"
        Me.rbtnPort3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbtnPort3.Size = New System.Drawing.Size(88, 16)
        Me.rbtnPort3.TabIndex = 6
        Me.rbtnPort3.Text = "COM3"
        Me.rbtnPort3.UseVisualStyleBackColor = False
        '
        'rbtnPort2
        '
        Me.rbtnPort2.BackColor = System.Drawing.SystemColors.Control
        Me.rbtnPort2.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbtnPort2.Enabled = False
        Me.rbtnPort2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbtnPort2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnPort2.Location = New System.Drawing.Point(16, 48)
        Me.rbtnPort2.Name = "rbtnPort2"
        Me.rbtnPort2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbtnPort2.Size = New System.Drawing.Size(88, 16)
        Me.rbtnPort2.TabIndex = 5
        Me.rbtnPort2.Text = "COM2"
        Me.rbtnPort2.UseVisualStyleBackColor = False
        '
        'rbtnPort1
        '
        Me.rbtnPort1.BackColor = System.Drawing.SystemColors.Control
        Me.rbtnPort1.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbtnPort1.Enabled = False
        Me.rbtnPort1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbtnPort1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnPort1.Location = New System.Drawing.Point(16, 24)
        Me.rbtnPort1.Name = "rbtnPort1"
        Me.rbtnPort1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbtnPort1.Size = New System.Drawing.Size(88, 16)
        Me.rbtnPort1.TabIndex = 4
        Me.rbtnPort1.Text = "COM1"
        Me.rbtnPort1.UseVisualStyleBackColor = False
        '
        'BaudRateFrame
        '
        Me.BaudRateFrame.BackColor = System.Drawing.SystemColors.Control
        Me.BaudRateFrame.Controls.Add(Me.Baud0)
        Me.BaudRateFrame.Controls.Add(Me.Baud6)
        Me.BaudRateFrame.Controls.Add(Me.Baud7)
        Me.BaudRateFrame.Controls.Add(Me.Baud5)
        Me.BaudRateFrame.Controls.Add(Me.Baud4)
        Me.BaudRateFrame.Controls.Add(Me.Baud3)
        Me.BaudRateFrame.Controls.Add(Me.Baud2)
        Me.BaudRateFrame.Controls.Add(Me.Baud1)
        Me.BaudRateFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BaudRateFrame.Location = New System.Drawing.Point(159, 56)
        Me.BaudRateFrame.Name = "BaudRateFrame"
        Me.BaudRateFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BaudRateFrame.Size = New System.Drawing.Size(217, 128)
        Me.BaudRateFrame.TabIndex = 27
        Me.BaudRateFrame.TabStop = False
        Me.BaudRateFrame.Text = "Baud Rate"
        '
        'Baud0
        '
        Me.Baud0.BackColor = System.Drawing.SystemColors.Control
        Me.Baud0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Baud0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Baud0.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Baud0.Location = New System.Drawing.Point(16, 24)
        Me.Baud0.Name = "Baud0"
        Me.Baud0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Baud0.Size = New System.Drawing.Size(88, 16)
        Me.Baud0.TabIndex = 12
        Me.Baud0.TabStop = True
        Me.Baud0.Text = "1200"
        Me.Baud0.UseVisualStyleBackColor = False
        '
        'Baud6
        '
        Me.Baud6.BackColor = System.Drawing.SystemColors.Control
        Me.Baud6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Baud6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Baud6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Baud6.Location = New System.Drawing.Point(128, 72)
        Me.Baud6.Name = "Baud6"
        Me.Baud6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Baud6.Size = New System.Drawing.Size(80, 16)
        Me.Baud6.TabIndex = 11
        Me.Baud6.TabStop = True
        Me.Baud6.Text = "57600"
        Me.Baud6.UseVisualStyleBackColor = False
        '
        'Baud7
        '
        Me.Baud7.BackColor = System.Drawing.SystemColors.Control
        Me.Baud7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Baud7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Baud7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Baud7.Location = New System.Drawing.Point(128, 96)
        Me.Baud7.Name = "Baud7"
        Me.Baud7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Baud7.Size = New System.Drawing.Size(80, 16)
        Me.Baud7.TabIndex = 10
        Me.Baud7.TabStop = True
        Me.Baud7.Text = "115200"
        Me.Baud7.UseVisualStyleBackColor = False
        '
        'Baud5
        '
        Me.Baud5.BackColor = System.Drawing.SystemColors.Control
        Me.Baud5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Baud5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Baud5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Baud5.Location = New System.Drawing.Point(128, 48)
        Me.Baud5.Name = "Baud5"
        Me.Baud5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Baud5.Size = New System.Drawing.Size(80, 16)
        Me.Baud5.TabIndex = 9
        Me.Baud5.TabStop = True
        Me.Baud5.Text = "38400"
        Me.Baud5.UseVisualStyleBackColor = False
        '
        'Baud4
        '
        Me.Baud4.BackColor = System.Drawing.SystemColors.Control
        Me.Baud4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Baud4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Baud4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Baud4.Location = New System.Drawing.Point(128, 24)
        Me.Baud4.Name = "Baud4"
        Me.Baud4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Baud4.Size = New System.Drawing.Size(80, 16)
        Me.Baud4.TabIndex = 8
        Me.Baud4.TabStop = True
        Me.Baud4.Text = "19200"
        Me.Baud4.UseVisualStyleBackColor = False
        '
        'Baud3
        '
        Me.Baud3.BackColor = System.Drawing.SystemColors.Control
        Me.Baud3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Baud3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Baud3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Baud3.Location = New System.Drawing.Point(16, 96)
        Me.Baud3.Name = "Baud3"
        Me.Baud3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Baud3.Size = New System.Drawing.Size(96, 16)
        Me.Baud3.TabIndex = 7
        Me.Baud3.TabStop = True
        Me.Baud3.Text = "9600"
        Me.Baud3.UseVisualStyleBackColor = False
        '
        'Baud2
        '
        Me.Baud2.BackColor = System.Drawing.SystemColors.Control
        Me.Baud2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Baud2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Baud2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Baud2.Location = New System.Drawing.Point(16, 72)
        Me.Baud2.Name = "Baud2"
        Me.Baud2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Baud2.Size = New System.Drawing.Size(96, 16)
        Me.Baud2.TabIndex = 6
        Me.Baud2.TabStop = True
        Me.Baud2.Text = "4800"
        Me.Baud2.UseVisualStyleBackColor = False
        '
        'Baud1
        '
        Me.Baud1.BackColor = System.Drawing.SystemColors.Control
        Me.Baud1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Baud1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Baud1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Baud1.Location = New System.Drawing.Point(16, 48)
        Me.Baud1.Name = "Baud1"
        Me.Baud1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Baud1.Size = New System.Drawing.Size(88, 16)
        Me.Baud1.TabIndex = 5
        Me.Baud1.TabStop = True
        Me.Baud1.Text = "2400"
        Me.Baud1.UseVisualStyleBackColor = False
        '
        'statusBox
        '
        Me.statusBox.BackColor = System.Drawing.SystemColors.Control
        Me.statusBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.statusBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.statusBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.statusBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.statusBox.Location = New System.Drawing.Point(15, 216)
        Me.statusBox.Name = "statusBox"
        Me.statusBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.statusBox.Size = New System.Drawing.Size(192, 64)
        Me.statusBox.TabIndex = 28
        Me.statusBox.Text = "Checking available Com-Ports..."
        '
        'cmbSlaveAddresses
        '
        Me.cmbSlaveAddresses.FormattingEnabled = True
        Me.cmbSlaveAddresses.Location = New System.Drawing.Point(16, 16)
        Me.cmbSlaveAddresses.Name = "cmbSlaveAddresses"
        Me.cmbSlaveAddresses.Size = New System.Drawing.Size(61, 21)
        Me.cmbSlaveAddresses.TabIndex = 35
        Me.cmbSlaveAddresses.Visible = False
        '
        'lblSlaveAddress
        '
        Me.lblSlaveAddress.AutoSize = True
        Me.lblSlaveAddress.Location = New System.Drawing.Point(83, 19)
        Me.lblSlaveAddress.Name = "lblSlaveAddress"
        Me.lblSlaveAddress.Size = New System.Drawing.Size(74, 13)
        Me.lblSlaveAddress.TabIndex = 36
        Me.lblSlaveAddress.Text = "Slave address"
        Me.lblSlaveAddress.Visible = False
        '
        'chkSlaveAddressesAndNames
        '
        Me.chkSlaveAddressesAndNames.AutoSize = True
        Me.chkSlaveAddressesAndNames.Checked = Global.CAT.SerCom.My.MySettings.Default.chkSlaveAddressesAndNames
        Me.chkSlaveAddressesAndNames.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Global.CAT.SerCom.My.MySettings.Default, "chkSlaveAddressesAndNames", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkSlaveAddressesAndNames.Location = New System.Drawing.Point(18, 19)
        Me.chkSlaveAddressesAndNames.Name = "chkSlaveAddressesAndNames"
        Me.chkSlaveAddressesAndNames.Size = New System.Drawing.Size(15, 14)
        Me.chkSlaveAddressesAndNames.TabIndex = 37
        Me.chkSlaveAddressesAndNames.UseVisualStyleBackColor = True
        '
        'RS232Settings
        '
        Me.AcceptButton = Me.btnSaveAndClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(392, 298)
        Me.Controls.Add(Me.chkSlaveAddressesAndNames)
        Me.Controls.Add(Me.btnSaveAndClose2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblDeviceCount)
        Me.Controls.Add(Me.lblSlaveAddressAndDeviceName)
        Me.Controls.Add(Me.btnAutoDetectOrStop)
        Me.Controls.Add(Me.PortFrame)
        Me.Controls.Add(Me.BaudRateFrame)
        Me.Controls.Add(Me.statusBox)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.txtDeviceCount)
        Me.Controls.Add(Me.lblSlaveAddress)
        Me.Controls.Add(Me.cmbSlaveAddressesAndNames)
        Me.Controls.Add(Me.cmbSlaveAddresses)
        Me.Controls.Add(Me.lbRS232Settings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(398, 326)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(398, 223)
        Me.Name = "RS232Settings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RS232 Settings"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PortFrame.ResumeLayout(False)
        Me.BaudRateFrame.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnSaveAndClose2 As System.Windows.Forms.Button
    Friend WithEvents lbRS232Settings As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtDeviceCount As System.Windows.Forms.TextBox
    Friend WithEvents lblDeviceCount As System.Windows.Forms.Label
    Friend WithEvents cmbSlaveAddressesAndNames As System.Windows.Forms.ComboBox
    Friend WithEvents lblSlaveAddressAndDeviceName As System.Windows.Forms.Label
    Public WithEvents btnAutoDetectOrStop As System.Windows.Forms.Button
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.Button
    Friend WithEvents PortFrame As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnPort3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnPort2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnPort1 As System.Windows.Forms.RadioButton
    Friend WithEvents BaudRateFrame As System.Windows.Forms.GroupBox
    Friend WithEvents Baud0 As System.Windows.Forms.RadioButton
    Friend WithEvents Baud6 As System.Windows.Forms.RadioButton
    Friend WithEvents Baud7 As System.Windows.Forms.RadioButton
    Friend WithEvents Baud5 As System.Windows.Forms.RadioButton
    Friend WithEvents Baud4 As System.Windows.Forms.RadioButton
    Friend WithEvents Baud3 As System.Windows.Forms.RadioButton
    Friend WithEvents Baud2 As System.Windows.Forms.RadioButton
    Friend WithEvents Baud1 As System.Windows.Forms.RadioButton
    Friend WithEvents statusBox As System.Windows.Forms.Label
    Friend WithEvents cmbSlaveAddresses As System.Windows.Forms.ComboBox
    Friend WithEvents lblSlaveAddress As System.Windows.Forms.Label
    Friend WithEvents cmbPortHigher3 As System.Windows.Forms.ComboBox
    Friend WithEvents rbtnPortHigher3 As System.Windows.Forms.RadioButton
    Friend WithEvents chkSlaveAddressesAndNames As System.Windows.Forms.CheckBox
End Class
