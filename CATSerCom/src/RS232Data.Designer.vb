<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RS232Data
    Inherits CAT.SerCom.LogForm

    'Windows Form-Designer benötigt die folgende Prozedur
    'Kann mit dem Windows Form Designer modifiziert werden.
    'Die Methode kann nicht mit Hilfe des Code-Editors modifiziert werden.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If Not RS232Instanz Is Nothing Then

                'When disposing the DataRS232 Form then the variable "isDisposing" is set 
                isDisposing = True
                disposingActive = True

                ' Don't need receives events anymore
                RemoveHandler RS232Instanz.SendingToCOM, AddressOf RS232Instanz_SendingToCOM
                RemoveHandler RS232Instanz.AnswerFromCOM, AddressOf RS232Instanz_AnswerFromCOM
                RemoveHandler RS232Instanz.RawDataFromCOM, AddressOf RS232Instanz_RawDataFromCOM

                'Instance aufheben
                RS232Instanz = Nothing
            End If

            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub

    Private components As System.ComponentModel.IContainer

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Sie kann mit dem Windows Form-Designer modifiziert werden.
    'Die Methode kann nicht mit dem Code-Editor modifiziert werden.
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LblHandshakeTimeMax As System.Windows.Forms.Label
    Friend WithEvents LblEchoTimeMax As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LblNumberSending As System.Windows.Forms.Label
    Friend WithEvents LblNumberReading As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LblHandshakeTimeMax = New System.Windows.Forms.Label()
        Me.LblEchoTimeMax = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LblNumberSending = New System.Windows.Forms.Label()
        Me.LblNumberReading = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'StartStopButton
        '
        Me.StartStopButton.Location = New System.Drawing.Point(8, 388)
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(311, 388)
        '
        'txtLog
        '
        Me.txtLog.Size = New System.Drawing.Size(399, 344)
        '
        'MenuAutoResetTime
        '
        Me.MenuAutoResetTime.Visible = True
        '
        'mnuAutoInsertDateTime
        '
        Me.mnuAutoInsertDateTime.Visible = True
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(209, 379)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 16)
        Me.Label8.TabIndex = 65
        Me.Label8.Text = "Max. answer time"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(235, 395)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 62
        Me.Label3.Text = "Echo"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(235, 411)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 63
        Me.Label4.Text = "Handshake"
        '
        'LblHandshakeTimeMax
        '
        Me.LblHandshakeTimeMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblHandshakeTimeMax.Location = New System.Drawing.Point(195, 411)
        Me.LblHandshakeTimeMax.Name = "LblHandshakeTimeMax"
        Me.LblHandshakeTimeMax.Size = New System.Drawing.Size(40, 16)
        Me.LblHandshakeTimeMax.TabIndex = 66
        Me.LblHandshakeTimeMax.Text = "0"
        Me.LblHandshakeTimeMax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblEchoTimeMax
        '
        Me.LblEchoTimeMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblEchoTimeMax.Location = New System.Drawing.Point(195, 395)
        Me.LblEchoTimeMax.Name = "LblEchoTimeMax"
        Me.LblEchoTimeMax.Size = New System.Drawing.Size(40, 16)
        Me.LblEchoTimeMax.TabIndex = 64
        Me.LblEchoTimeMax.Text = "0"
        Me.LblEchoTimeMax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(147, 395)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "Reading"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(147, 411)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "Sending"
        '
        'LblNumberSending
        '
        Me.LblNumberSending.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblNumberSending.Location = New System.Drawing.Point(101, 411)
        Me.LblNumberSending.Name = "LblNumberSending"
        Me.LblNumberSending.Size = New System.Drawing.Size(46, 16)
        Me.LblNumberSending.TabIndex = 60
        Me.LblNumberSending.Text = "0"
        Me.LblNumberSending.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblNumberReading
        '
        Me.LblNumberReading.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblNumberReading.Location = New System.Drawing.Point(103, 395)
        Me.LblNumberReading.Name = "LblNumberReading"
        Me.LblNumberReading.Size = New System.Drawing.Size(44, 16)
        Me.LblNumberReading.TabIndex = 59
        Me.LblNumberReading.Text = "0"
        Me.LblNumberReading.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(145, 379)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 61
        Me.Label5.Text = "Statistics"
        '
        'RS232Data
        '
        Me.ClientSize = New System.Drawing.Size(399, 437)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LblHandshakeTimeMax)
        Me.Controls.Add(Me.LblEchoTimeMax)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LblNumberSending)
        Me.Controls.Add(Me.LblNumberReading)
        Me.Controls.Add(Me.Label5)
        Me.MinimumSize = New System.Drawing.Size(415, 216)
        Me.Name = "RS232Data"
        Me.Controls.SetChildIndex(Me.CloseButton, 0)
        Me.Controls.SetChildIndex(Me.StartStopButton, 0)
        Me.Controls.SetChildIndex(Me.txtLog, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.LblNumberReading, 0)
        Me.Controls.SetChildIndex(Me.LblNumberSending, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.LblEchoTimeMax, 0)
        Me.Controls.SetChildIndex(Me.LblHandshakeTimeMax, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label8, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
