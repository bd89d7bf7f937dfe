Partial Class Step5
    Inherits TSWizards.BaseExteriorStep

    Private itemsPrepared As TSWizards.Controls.BulletList
    Private components As System.ComponentModel.IContainer = Nothing
    Friend WithEvents Label1 As System.Windows.Forms.Label

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.itemsPrepared = New TSWizards.Controls.BulletList
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Description
        '
        Me.Description.Name = "Description"
        Me.Description.Text = "Please confirm your patient information."
        '
        'itemsPrepared
        '
        Me.itemsPrepared.Location = New System.Drawing.Point(32, 64)
        Me.itemsPrepared.Name = "itemsPrepared"
        Me.itemsPrepared.Size = New System.Drawing.Size(264, 184)
        Me.itemsPrepared.TabIndex = 2
        Me.itemsPrepared.Text = "You have set following database entries:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 248)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 40)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Please click finish to save the patient informations!"
        '
        'Step5
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.itemsPrepared)
        Me.IsFinished = True
        Me.Name = "Step5"
        Me.NextStep = "FINISHED"
        Me.PreviousStep = "Step2Name"
        Me.StepDescription = "Please confirm your patient information."
        Me.StepTitle = "Patient information confirmation."
        Me.Controls.SetChildIndex(Me.Description, 0)
        Me.Controls.SetChildIndex(Me.itemsPrepared, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.ResumeLayout(False)

    End Sub
End Class
