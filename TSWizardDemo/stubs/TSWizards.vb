' Stand-in for the outside TSWizards library, which no package registry serves: a wizard form that
' registers steps by name and navigates them, the steps it shows, and a bulleted list control, with
' only the members the demo's steps call.
Imports System.ComponentModel
Imports System.Drawing

Namespace Global.TSWizards

    Public Class ShowStepEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' A wizard page: a UserControl with a Description label, its neighbours by name and the wizard
    ''' it is in.
    ''' </summary>
    Public Class BaseExteriorStep
        Inherits UserControl

        Protected Friend Description As New Label()
        Private _nextStep As String = ""

        ''' <summary>
        ''' Read only inside UpdateButtons, which runs on AddStep, MoveTo or a NextStepChanged
        ''' event, so setting IsFinished alone does not enable Finish until one of those happens.
        ''' </summary>
        Public Property IsFinished As Boolean
        Public Property PreviousStep As String = ""
        Public Property StepDescription As String = ""
        Public Property StepTitle As String = ""
        Public Property Wizard As BaseWizard

        Public Event ShowStep As EventHandler(Of ShowStepEventArgs)
        Public Event NextStepChanged As EventHandler
        Public Event ResetStep As EventHandler

        Public Sub New()
            Description.Location = New Point(8, 8)
            Description.Size = New Size(400, 40)
            Description.Font = New Font(Font, FontStyle.Bold)
            Controls.Add(Description)
            Size = New Size(416, 304)
        End Sub

        Public Property NextStep As String
            Get
                Return _nextStep
            End Get
            Set(ByVal value As String)
                ' Raising only on a real change keeps redundant sets from refreshing the wizard's
                ' buttons; the wizard's AddStep handler is what turns this event into
                ' UpdateButtons.
                If value <> _nextStep Then
                    _nextStep = value
                    RaiseEvent NextStepChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Empty hook that derived steps override; FinishWizard reaches it through Finish before
        ''' the wizard sets DialogResult and closes.
        ''' </summary>
        Protected Overridable Sub OnFinish()
        End Sub

        ''' <summary>
        ''' Called by MoveTo only after the step is visible and the buttons are updated, so ShowStep
        ''' handlers see the final state.
        ''' </summary>
        Friend Sub Shown()
            RaiseEvent ShowStep(Me, New ShowStepEventArgs())
        End Sub

        Friend Sub Finish()
            OnFinish()
        End Sub
    End Class

    ''' <summary>
    ''' The wizard: shows the first registered step; Back goes to the step's PreviousStep, Next to its
    ''' NextStep, and Finish, enabled on a step whose IsFinished is True, finishes it and closes the
    ''' wizard with DialogResult.OK.
    ''' </summary>
    Public Class BaseWizard
        Inherits Form

        ''' <summary>
        ''' Keyed by the step's registered name; Add throws on a duplicate name, and Back, Next and
        ''' UpdateButtons look names up here.
        ''' </summary>
        Private ReadOnly steps As New Dictionary(Of String, BaseExteriorStep)()
        Private ReadOnly stepPanel As New Panel()
        Private ReadOnly titleLabel As New Label()
        Public ReadOnly BackButton As New Button()
        Public ReadOnly NextButton As New Button()
        Public ReadOnly FinishButton As New Button()

        Public Sub New()
            Text = "Wizard"
            ClientSize = New Size(432, 400)
            FormBorderStyle = FormBorderStyle.FixedDialog
            titleLabel.SetBounds(8, 8, 416, 24)
            titleLabel.Font = New Font(Font.FontFamily, 11, FontStyle.Bold)
            stepPanel.SetBounds(8, 36, 416, 312)
            ' Buttons start at x = 96 and step 82 apart, so Back, Next and Finish sit at 96, 178
            ' and 260, each 75 wide with 7-pixel gaps.
            Dim x As Integer = 96
            For Each button As Button In New Button() {BackButton, NextButton, FinishButton}
                button.SetBounds(x, 360, 75, 28)
                x += 82
            Next
            BackButton.Text = "< Back"
            NextButton.Text = "Next >"
            FinishButton.Text = "Finish"
            Controls.AddRange(New Control() {titleLabel, stepPanel, BackButton, NextButton, FinishButton})
            ' CurrentStep is read when the click happens, not here, so the handlers need at least
            ' one step added before a click.
            AddHandler BackButton.Click, Sub() MoveTo(CurrentStep.PreviousStep)
            AddHandler NextButton.Click, Sub() MoveTo(CurrentStep.NextStep)
            AddHandler FinishButton.Click, AddressOf FinishWizard
        End Sub

        Public Property CurrentStep As BaseExteriorStep

        Public Sub AddStep(ByVal name As String, ByVal wizardStep As BaseExteriorStep)
            steps.Add(name, wizardStep)
            wizardStep.Wizard = Me
            wizardStep.Visible = False
            stepPanel.Controls.Add(wizardStep)
            ' The handler ignores its sender, so a NextStep change on any registered step, even a
            ' hidden one, refreshes the buttons from the current step.
            AddHandler wizardStep.NextStepChanged, Sub() UpdateButtons()
            ' The first step added becomes current; later ones only refresh the buttons, since the
            ' current step's PreviousStep or NextStep may now name a registered step.
            If CurrentStep Is Nothing Then MoveTo(name) Else UpdateButtons()
        End Sub

        ''' <summary>
        ''' Throws KeyNotFoundException for a name that was never added.
        ''' </summary>
        Public Function GetStep(ByVal name As String) As BaseExteriorStep
            Return steps(name)
        End Function

        Private Sub MoveTo(ByVal name As String)
            ' Names not registered are ignored, leaving the current step and buttons unchanged.
            If Not steps.ContainsKey(name) Then Return
            If CurrentStep IsNot Nothing Then CurrentStep.Visible = False
            CurrentStep = steps(name)
            titleLabel.Text = CurrentStep.StepTitle
            CurrentStep.Visible = True
            UpdateButtons()
            CurrentStep.Shown()
        End Sub

        Private Sub UpdateButtons()
            BackButton.Enabled = steps.ContainsKey(CurrentStep.PreviousStep)
            NextButton.Enabled = steps.ContainsKey(CurrentStep.NextStep)
            FinishButton.Enabled = CurrentStep.IsFinished
        End Sub

        Private Sub FinishWizard(ByVal sender As Object, ByVal e As EventArgs)
            CurrentStep.Finish()
            ' Setting DialogResult closes a modally shown form; Close is still needed when the
            ' wizard was shown with Show.
            DialogResult = DialogResult.OK
            Close()
        End Sub
    End Class

End Namespace

Namespace Global.TSWizards.Controls

    ''' <summary>
    ''' Draws its Text and then its Items as a bulleted list.
    ''' </summary>
    Public Class BulletList
        Inherits Control

        ''' <summary>
        ''' BindingList raises ListChanged on every add, remove, set or reset, which the constructor
        ''' turns into a repaint.
        ''' </summary>
        Public ReadOnly Items As New BindingList(Of String)()

        Public Sub New()
            AddHandler Items.ListChanged, Sub() Invalidate()
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim y As Single = 0
            Using brush As New SolidBrush(ForeColor)
                e.Graphics.DrawString(Text, Font, brush, 0, y)
                For Each item As String In Items
                    ' Text sits at y = 0 and each item one line height plus 2 below the last; with
                    ' Font.Height 13, items land at 15, 30, 45, indented 8 pixels.
                    y += Font.Height + 2
                    e.Graphics.DrawString(ChrW(&H2022) & " " & item, Font, brush, 8, y)
                Next
            End Using
        End Sub
    End Class

End Namespace
