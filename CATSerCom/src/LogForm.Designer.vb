Partial Class LogForm
Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            isDisposing = disposing
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected WithEvents StartStopButton As System.Windows.Forms.Button
    Protected WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Protected WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents MenuClose As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLog As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents TBarBtnClear As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBarBtnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBarBtnLog As System.Windows.Forms.ToolBarButton
    Friend WithEvents SeperatorToolBarButton1 As System.Windows.Forms.ToolBarButton
    Protected WithEvents txtLog As SearchableControls.SearchableRichTextBox
    Friend WithEvents MenuSaveAllAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuNew As System.Windows.Forms.MenuItem
    Protected WithEvents MenuHistoryDepth As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptionsSeperator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptionsTimeFormats As System.Windows.Forms.MenuItem
    Protected WithEvents MenuResetTime As System.Windows.Forms.MenuItem
    Protected WithEvents mnuOptionsTimeFormatsClockTime As System.Windows.Forms.MenuItem
    Protected WithEvents mnuOptionsTimeFormatsDuration As System.Windows.Forms.MenuItem
    Protected WithEvents MenuAutoResetTime As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Protected WithEvents MenuClearWindow As System.Windows.Forms.MenuItem
    Protected WithEvents mnuAutoInsertDateTime As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptionsSeperator2 As System.Windows.Forms.MenuItem
    Protected WithEvents MenuInsertDateTime As System.Windows.Forms.MenuItem
    Protected WithEvents MenuSaveSettingsAsXML As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilePrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilePrintPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilePageSetup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogForm))
        Me.txtLog = New SearchableControls.SearchableRichTextBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.StartStopButton = New System.Windows.Forms.Button()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuNew = New System.Windows.Forms.MenuItem()
        Me.MenuSaveAllAs = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuFilePrint = New System.Windows.Forms.MenuItem()
        Me.mnuFilePrintPreview = New System.Windows.Forms.MenuItem()
        Me.mnuFilePageSetup = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuClose = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuHistoryDepth = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuClearWindow = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuResetTime = New System.Windows.Forms.MenuItem()
        Me.MenuInsertDateTime = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuLog = New System.Windows.Forms.MenuItem()
        Me.mnuOptionsSeperator1 = New System.Windows.Forms.MenuItem()
        Me.mnuOptionsTimeFormats = New System.Windows.Forms.MenuItem()
        Me.mnuOptionsTimeFormatsClockTime = New System.Windows.Forms.MenuItem()
        Me.mnuOptionsTimeFormatsDuration = New System.Windows.Forms.MenuItem()
        Me.MenuAutoResetTime = New System.Windows.Forms.MenuItem()
        Me.mnuOptionsSeperator2 = New System.Windows.Forms.MenuItem()
        Me.mnuAutoInsertDateTime = New System.Windows.Forms.MenuItem()
        Me.MenuSaveSettingsAsXML = New System.Windows.Forms.MenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.TBarBtnSave = New System.Windows.Forms.ToolBarButton()
        Me.SeperatorToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.TBarBtnLog = New System.Windows.Forms.ToolBarButton()
        Me.TBarBtnClear = New System.Windows.Forms.ToolBarButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtLog
        '
        Me.txtLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtLog.AutoSize = True
        Me.txtLog.AutoWordSelection = True
        Me.txtLog.BackColor = System.Drawing.SystemColors.Window
        Me.txtLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLog.HideSelection = False
        Me.txtLog.Location = New System.Drawing.Point(0, 28)
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ReadOnly = True
        Me.txtLog.ShortcutsEnabled = False
        Me.txtLog.Size = New System.Drawing.Size(399, 468)
        Me.txtLog.TabIndex = 25
        Me.txtLog.Text = ""
        Me.txtLog.WordWrap = False
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CloseButton.Location = New System.Drawing.Point(311, 504)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(80, 40)
        Me.CloseButton.TabIndex = 26
        Me.CloseButton.Text = "Close"
        '
        'StartStopButton
        '
        Me.StartStopButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StartStopButton.BackColor = System.Drawing.SystemColors.Control
        Me.StartStopButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.StartStopButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.StartStopButton.Location = New System.Drawing.Point(8, 504)
        Me.StartStopButton.Name = "StartStopButton"
        Me.StartStopButton.Size = New System.Drawing.Size(80, 40)
        Me.StartStopButton.TabIndex = 28
        Me.StartStopButton.Text = "Stop"
        Me.StartStopButton.UseVisualStyleBackColor = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem4, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuNew, Me.MenuSaveAllAs, Me.MenuItem5, Me.mnuFilePrint, Me.mnuFilePrintPreview, Me.mnuFilePageSetup, Me.MenuItem13, Me.MenuClose})
        Me.MenuItem1.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.MenuItem1.Text = "File"
        '
        'MenuNew
        '
        Me.MenuNew.Index = 0
        Me.MenuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.MenuNew.Text = "New"
        '
        'MenuSaveAllAs
        '
        Me.MenuSaveAllAs.Index = 1
        Me.MenuSaveAllAs.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.MenuSaveAllAs.Text = "Save As..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "-"
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Index = 3
        Me.mnuFilePrint.Text = "Print"
        '
        'mnuFilePrintPreview
        '
        Me.mnuFilePrintPreview.Index = 4
        Me.mnuFilePrintPreview.Text = "Print preview"
        '
        'mnuFilePageSetup
        '
        Me.mnuFilePageSetup.Index = 5
        Me.mnuFilePageSetup.Text = "Page setup"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 6
        Me.MenuItem13.Text = "-"
        '
        'MenuClose
        '
        Me.MenuClose.Index = 7
        Me.MenuClose.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.MenuClose.Text = "Close"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuHistoryDepth, Me.MenuItem7, Me.MenuClearWindow, Me.MenuItem8, Me.MenuResetTime, Me.MenuInsertDateTime})
        Me.MenuItem4.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.MenuItem4.Text = "Edit"
        '
        'MenuHistoryDepth
        '
        Me.MenuHistoryDepth.Index = 0
        Me.MenuHistoryDepth.Shortcut = System.Windows.Forms.Shortcut.CtrlH
        Me.MenuHistoryDepth.Text = "History Depth..."
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Text = "-"
        '
        'MenuClearWindow
        '
        Me.MenuClearWindow.Index = 2
        Me.MenuClearWindow.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.MenuClearWindow.Text = "Clear Window"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.Text = "-"
        '
        'MenuResetTime
        '
        Me.MenuResetTime.Index = 4
        Me.MenuResetTime.Shortcut = System.Windows.Forms.Shortcut.F12
        Me.MenuResetTime.Text = "Reset Time"
        Me.MenuResetTime.Visible = False
        '
        'MenuInsertDateTime
        '
        Me.MenuInsertDateTime.Index = 5
        Me.MenuInsertDateTime.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.MenuInsertDateTime.Text = "Insert Date/Time"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuLog, Me.mnuOptionsSeperator1, Me.mnuOptionsTimeFormats, Me.MenuAutoResetTime, Me.mnuOptionsSeperator2, Me.mnuAutoInsertDateTime, Me.MenuSaveSettingsAsXML})
        Me.MenuItem2.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.MenuItem2.Text = "Options"
        '
        'MenuLog
        '
        Me.MenuLog.Index = 0
        Me.MenuLog.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.MenuLog.Text = "Log"
        '
        'mnuOptionsSeperator1
        '
        Me.mnuOptionsSeperator1.Index = 1
        Me.mnuOptionsSeperator1.Text = "-"
        Me.mnuOptionsSeperator1.Visible = False
        '
        'mnuOptionsTimeFormats
        '
        Me.mnuOptionsTimeFormats.Index = 2
        Me.mnuOptionsTimeFormats.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOptionsTimeFormatsClockTime, Me.mnuOptionsTimeFormatsDuration})
        Me.mnuOptionsTimeFormats.Text = "Time Formats"
        Me.mnuOptionsTimeFormats.Visible = False
        '
        'mnuOptionsTimeFormatsClockTime
        '
        Me.mnuOptionsTimeFormatsClockTime.Checked = My.MySettings.Default.MenuClockTime
        Me.mnuOptionsTimeFormatsClockTime.Index = 0
        Me.mnuOptionsTimeFormatsClockTime.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftT
        Me.mnuOptionsTimeFormatsClockTime.Text = "Clock Time"
        '
        'mnuOptionsTimeFormatsDuration
        '
        Me.mnuOptionsTimeFormatsDuration.Checked = My.MySettings.Default.MenuLoggingTime
        Me.mnuOptionsTimeFormatsDuration.Index = 1
        Me.mnuOptionsTimeFormatsDuration.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.mnuOptionsTimeFormatsDuration.Text = "Duration"
        '
        'MenuAutoResetTime
        '
        Me.MenuAutoResetTime.Checked = True
        Me.MenuAutoResetTime.Index = 3
        Me.MenuAutoResetTime.Shortcut = System.Windows.Forms.Shortcut.F11
        Me.MenuAutoResetTime.Text = " Reset Time after Clear"
        Me.MenuAutoResetTime.Visible = False
        '
        'mnuOptionsSeperator2
        '
        Me.mnuOptionsSeperator2.Index = 4
        Me.mnuOptionsSeperator2.Text = "-"
        Me.mnuOptionsSeperator2.Visible = False
        '
        'mnuAutoInsertDateTime
        '
        Me.mnuAutoInsertDateTime.Checked = True
        Me.mnuAutoInsertDateTime.Index = 5
        Me.mnuAutoInsertDateTime.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftI
        Me.mnuAutoInsertDateTime.Text = "Auto Insert Date/Time header"
        Me.mnuAutoInsertDateTime.Visible = False
        '
        'MenuSaveSettingsAsXML
        '
        Me.MenuSaveSettingsAsXML.Index = 6
        Me.MenuSaveSettingsAsXML.Text = "Save Settings as XML"
        Me.MenuSaveSettingsAsXML.Visible = False
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "log"
        Me.SaveFileDialog1.Filter = "Log files (*.log)|*.log"
        Me.SaveFileDialog1.OverwritePrompt = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TBarBtnSave, Me.SeperatorToolBarButton1, Me.TBarBtnLog, Me.TBarBtnClear})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(32, 32)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(399, 28)
        Me.ToolBar1.TabIndex = 34
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'TBarBtnSave
        '
        Me.TBarBtnSave.ImageIndex = 1
        Me.TBarBtnSave.Name = "TBarBtnSave"
        Me.TBarBtnSave.Text = "Save"
        Me.TBarBtnSave.ToolTipText = "Saves all displayed data to file."
        '
        'SeperatorToolBarButton1
        '
        Me.SeperatorToolBarButton1.Name = "SeperatorToolBarButton1"
        Me.SeperatorToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBarBtnLog
        '
        Me.TBarBtnLog.ImageIndex = 2
        Me.TBarBtnLog.Name = "TBarBtnLog"
        Me.TBarBtnLog.Text = "Log"
        Me.TBarBtnLog.ToolTipText = "Logs the data communication."
        '
        'TBarBtnClear
        '
        Me.TBarBtnClear.ImageIndex = 0
        Me.TBarBtnClear.Name = "TBarBtnClear"
        Me.TBarBtnClear.Text = "Clear"
        Me.TBarBtnClear.ToolTipText = "Clears all displayed data."
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Location = New System.Drawing.Point(367, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(35, 24)
        Me.PictureBox1.TabIndex = 56
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'LogForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(399, 551)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.txtLog)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StartStopButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(200, 215)
        Me.Name = "LogForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
