Partial Class Step2Name
    Inherits TSWizards.BaseExteriorStep

    Private components As System.ComponentModel.IContainer = Nothing
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents lblDateOfBirth As System.Windows.Forms.Label
    Friend WithEvents dtpDateOfBirth As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblPatientID As System.Windows.Forms.Label
    Friend WithEvents txtPatientID As System.Windows.Forms.TextBox
    Friend WithEvents lblGender As System.Windows.Forms.Label
    Friend WithEvents txtGender As System.Windows.Forms.TextBox
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents txtOperator As System.Windows.Forms.TextBox
    Friend WithEvents lblRemarks As System.Windows.Forms.Label
    Friend WithEvents txtRemarks As System.Windows.Forms.TextBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.lblLastName = New System.Windows.Forms.Label
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.lblFirstName = New System.Windows.Forms.Label
        Me.txtFirstName = New System.Windows.Forms.TextBox
        Me.lblDateOfBirth = New System.Windows.Forms.Label
        Me.dtpDateOfBirth = New System.Windows.Forms.DateTimePicker
        Me.lblPatientID = New System.Windows.Forms.Label
        Me.txtPatientID = New System.Windows.Forms.TextBox
        Me.lblGender = New System.Windows.Forms.Label
        Me.txtGender = New System.Windows.Forms.TextBox
        Me.lblOperator = New System.Windows.Forms.Label
        Me.txtOperator = New System.Windows.Forms.TextBox
        Me.lblRemarks = New System.Windows.Forms.Label
        Me.txtRemarks = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Description
        '
        Me.Description.Name = "Description"
        Me.Description.Text = "Please enter your patient information."
        '
        'lblLastName
        '
        Me.lblLastName.Location = New System.Drawing.Point(32, 59)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(96, 20)
        Me.lblLastName.TabIndex = 2
        Me.lblLastName.Text = "Last Name:"
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(136, 56)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(200, 20)
        Me.txtLastName.TabIndex = 3
        '
        'lblFirstName
        '
        Me.lblFirstName.Location = New System.Drawing.Point(32, 87)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(96, 20)
        Me.lblFirstName.TabIndex = 4
        Me.lblFirstName.Text = "First Name:"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(136, 84)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(200, 20)
        Me.txtFirstName.TabIndex = 5
        '
        'lblDateOfBirth
        '
        Me.lblDateOfBirth.Location = New System.Drawing.Point(32, 115)
        Me.lblDateOfBirth.Name = "lblDateOfBirth"
        Me.lblDateOfBirth.Size = New System.Drawing.Size(96, 20)
        Me.lblDateOfBirth.TabIndex = 6
        Me.lblDateOfBirth.Text = "Date of Birth:"
        '
        'dtpDateOfBirth
        '
        Me.dtpDateOfBirth.Location = New System.Drawing.Point(136, 112)
        Me.dtpDateOfBirth.Name = "dtpDateOfBirth"
        Me.dtpDateOfBirth.Size = New System.Drawing.Size(200, 20)
        Me.dtpDateOfBirth.TabIndex = 7
        Me.dtpDateOfBirth.Format = System.Windows.Forms.DateTimePickerFormat.Short
        '
        'lblPatientID
        '
        Me.lblPatientID.Location = New System.Drawing.Point(32, 143)
        Me.lblPatientID.Name = "lblPatientID"
        Me.lblPatientID.Size = New System.Drawing.Size(96, 20)
        Me.lblPatientID.TabIndex = 8
        Me.lblPatientID.Text = "Patient ID:"
        '
        'txtPatientID
        '
        Me.txtPatientID.Location = New System.Drawing.Point(136, 140)
        Me.txtPatientID.Name = "txtPatientID"
        Me.txtPatientID.Size = New System.Drawing.Size(200, 20)
        Me.txtPatientID.TabIndex = 9
        '
        'lblGender
        '
        Me.lblGender.Location = New System.Drawing.Point(32, 171)
        Me.lblGender.Name = "lblGender"
        Me.lblGender.Size = New System.Drawing.Size(96, 20)
        Me.lblGender.TabIndex = 10
        Me.lblGender.Text = "Gender:"
        '
        'txtGender
        '
        Me.txtGender.Location = New System.Drawing.Point(136, 168)
        Me.txtGender.Name = "txtGender"
        Me.txtGender.Size = New System.Drawing.Size(200, 20)
        Me.txtGender.TabIndex = 11
        '
        'lblOperator
        '
        Me.lblOperator.Location = New System.Drawing.Point(32, 199)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(96, 20)
        Me.lblOperator.TabIndex = 12
        Me.lblOperator.Text = "Operator:"
        '
        'txtOperator
        '
        Me.txtOperator.Location = New System.Drawing.Point(136, 196)
        Me.txtOperator.Name = "txtOperator"
        Me.txtOperator.Size = New System.Drawing.Size(200, 20)
        Me.txtOperator.TabIndex = 13
        '
        'lblRemarks
        '
        Me.lblRemarks.Location = New System.Drawing.Point(32, 227)
        Me.lblRemarks.Name = "lblRemarks"
        Me.lblRemarks.Size = New System.Drawing.Size(96, 20)
        Me.lblRemarks.TabIndex = 14
        Me.lblRemarks.Text = "Remarks:"
        '
        'txtRemarks
        '
        Me.txtRemarks.Location = New System.Drawing.Point(136, 224)
        Me.txtRemarks.Name = "txtRemarks"
        Me.txtRemarks.Size = New System.Drawing.Size(200, 20)
        Me.txtRemarks.TabIndex = 15
        '
        'Step2Name
        '
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.lblDateOfBirth)
        Me.Controls.Add(Me.dtpDateOfBirth)
        Me.Controls.Add(Me.lblPatientID)
        Me.Controls.Add(Me.txtPatientID)
        Me.Controls.Add(Me.lblGender)
        Me.Controls.Add(Me.txtGender)
        Me.Controls.Add(Me.lblOperator)
        Me.Controls.Add(Me.txtOperator)
        Me.Controls.Add(Me.lblRemarks)
        Me.Controls.Add(Me.txtRemarks)
        Me.IsFinished = False
        Me.Name = "Step2Name"
        Me.NextStep = "Step5"
        Me.PreviousStep = ""
        Me.StepDescription = "Please enter your patient information."
        Me.StepTitle = "Patient information."
        Me.Controls.SetChildIndex(Me.Description, 0)
        Me.Controls.SetChildIndex(Me.lblLastName, 0)
        Me.Controls.SetChildIndex(Me.txtLastName, 0)
        Me.Controls.SetChildIndex(Me.lblFirstName, 0)
        Me.Controls.SetChildIndex(Me.txtFirstName, 0)
        Me.Controls.SetChildIndex(Me.lblDateOfBirth, 0)
        Me.Controls.SetChildIndex(Me.dtpDateOfBirth, 0)
        Me.Controls.SetChildIndex(Me.lblPatientID, 0)
        Me.Controls.SetChildIndex(Me.txtPatientID, 0)
        Me.Controls.SetChildIndex(Me.lblGender, 0)
        Me.Controls.SetChildIndex(Me.txtGender, 0)
        Me.Controls.SetChildIndex(Me.lblOperator, 0)
        Me.Controls.SetChildIndex(Me.txtOperator, 0)
        Me.Controls.SetChildIndex(Me.lblRemarks, 0)
        Me.Controls.SetChildIndex(Me.txtRemarks, 0)
        Me.ResumeLayout(False)

    End Sub
End Class
