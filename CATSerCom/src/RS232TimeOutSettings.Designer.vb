Partial Friend Class RS232TimeOutSettings
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents NumberOfDevicesComboBox As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents SaveButton As Button
    Friend WithEvents AbbruchButton As Button
    Friend WithEvents chkUniqueSlaveAddressMode As CheckBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents chkDeviceWithInternalRS485 As CheckBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RS232TimeOutSettings))
        Me.NumberOfDevicesComboBox = New System.Windows.Forms.ComboBox()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.AbbruchButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkUniqueSlaveAddressMode = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkDeviceWithInternalRS485 = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'NumberOfDevicesComboBox
        '
        Me.NumberOfDevicesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NumberOfDevicesComboBox.Location = New System.Drawing.Point(19, 112)
        Me.NumberOfDevicesComboBox.Name = "NumberOfDevicesComboBox"
        Me.NumberOfDevicesComboBox.Size = New System.Drawing.Size(64, 21)
        Me.NumberOfDevicesComboBox.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.NumberOfDevicesComboBox, "The max. number of connected devices.")
        '
        'SaveButton
        '
        Me.SaveButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SaveButton.Location = New System.Drawing.Point(11, 192)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(88, 32)
        Me.SaveButton.TabIndex = 22
        Me.SaveButton.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.SaveButton, "Saves time out settings and closes this window.")
        '
        'AbbruchButton
        '
        Me.AbbruchButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.AbbruchButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AbbruchButton.Location = New System.Drawing.Point(155, 192)
        Me.AbbruchButton.Name = "AbbruchButton"
        Me.AbbruchButton.Size = New System.Drawing.Size(88, 32)
        Me.AbbruchButton.TabIndex = 23
        Me.AbbruchButton.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.AbbruchButton, "Closes this window without saving the time out settings.")
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(232, 84)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "For time out settings, please choose maximum number of connected slave addresses " &
    "(devices) at the Com-Port or Aux-Port."
        '
        'chkUniqueSlaveAddressMode
        '
        Me.chkUniqueSlaveAddressMode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkUniqueSlaveAddressMode.Location = New System.Drawing.Point(19, 144)
        Me.chkUniqueSlaveAddressMode.Name = "chkUniqueSlaveAddressMode"
        Me.chkUniqueSlaveAddressMode.Size = New System.Drawing.Size(176, 16)
        Me.chkUniqueSlaveAddressMode.TabIndex = 25
        Me.chkUniqueSlaveAddressMode.Text = "Unique slave address mode"
        Me.ToolTip1.SetToolTip(Me.chkUniqueSlaveAddressMode, "Activate this Checkbox, if every device has its unique slave address.")
        '
        'chkDeviceWithInternalRS485
        '
        Me.chkDeviceWithInternalRS485.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDeviceWithInternalRS485.Location = New System.Drawing.Point(19, 160)
        Me.chkDeviceWithInternalRS485.Name = "chkDeviceWithInternalRS485"
        Me.chkDeviceWithInternalRS485.Size = New System.Drawing.Size(176, 16)
        Me.chkDeviceWithInternalRS485.TabIndex = 25
        Me.chkDeviceWithInternalRS485.Text = "Device with internal RS485"
        Me.ToolTip1.SetToolTip(Me.chkDeviceWithInternalRS485, "Activate this Checkbox, if every device has a different slave address.")
        '
        'RS232TimeOutSettings
        '
        Me.AcceptButton = Me.SaveButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(254, 243)
        Me.Controls.Add(Me.chkUniqueSlaveAddressMode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.AbbruchButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.NumberOfDevicesComboBox)
        Me.Controls.Add(Me.chkDeviceWithInternalRS485)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RS232TimeOutSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RS232 TimeOut Settings"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
