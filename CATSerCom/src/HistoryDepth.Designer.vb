Partial Friend Class HistoryDepth
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents DepthNumericUpDown As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents SaveButton As Button
    Friend WithEvents AbbruchButton As Button
    Friend WithEvents ToolTip1 As ToolTip

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.DepthNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.AbbruchButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.DepthNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DepthNumericUpDown
        '
        Me.DepthNumericUpDown.Location = New System.Drawing.Point(19, 112)
        Me.DepthNumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DepthNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DepthNumericUpDown.Name = "DepthNumericUpDown"
        Me.DepthNumericUpDown.Size = New System.Drawing.Size(96, 20)
        Me.DepthNumericUpDown.TabIndex = 19
        Me.DepthNumericUpDown.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.ToolTip1.SetToolTip(Me.DepthNumericUpDown, "The number of sent and received lines after which the window is cleared.")
        '
        'SaveButton
        '
        Me.SaveButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.SaveButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SaveButton.Location = New System.Drawing.Point(11, 152)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(88, 32)
        Me.SaveButton.TabIndex = 22
        Me.SaveButton.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.SaveButton, "Saves the history depth and closes this window.")
        '
        'AbbruchButton
        '
        Me.AbbruchButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.AbbruchButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AbbruchButton.Location = New System.Drawing.Point(155, 152)
        Me.AbbruchButton.Name = "AbbruchButton"
        Me.AbbruchButton.Size = New System.Drawing.Size(88, 32)
        Me.AbbruchButton.TabIndex = 23
        Me.AbbruchButton.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.AbbruchButton, "Closes this window without changing the history depth.")
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(232, 84)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Please choose the history depth: the number of sent and received lines the data " &
    "communication window shows before it is cleared."
        '
        'HistoryDepth
        '
        Me.AcceptButton = Me.SaveButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.AbbruchButton
        Me.ClientSize = New System.Drawing.Size(254, 203)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.AbbruchButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.DepthNumericUpDown)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HistoryDepth"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "History Depth"
        Me.TopMost = True
        CType(Me.DepthNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
