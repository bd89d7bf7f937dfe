Imports System.IO
Imports System.Threading
Imports SearchableControls

Public Partial Class LogForm
    Inherits System.Windows.Forms.Form

#Region "Private Properties"

    ' Instance of RS232 passed to LogForm
    Public WithEvents RS232Instanz As RS232
    ' PrintDocument control to handle Print, PrintPreview,
    ' and PageSetup dialog calls 
    Private WithEvents pdoc As New System.Drawing.Printing.PrintDocument

    Private txtDocument As String
    ' Helper class that gives access to the XML-backed settings of the LogForm.
    Public LogFormXmlHelperClass1 As LogFormXmlHelperClass


#End Region

#Region "Public Declarations"

    'variables for calculating time differences
    Private communicationDateTimeOld As System.TimeSpan
    Private startTime As System.TimeSpan
    ''' <summary>
    ''' An existing log file is appended to unless the user chooses overwrite in ShowSaveFileDialog.
    ''' </summary>
    Public AppendToFile As Boolean = True
    Public LogDataHandlerAdded As Boolean
    Public DisplayDataHasStopped As Boolean
    Public startResetLoggingDuration As Boolean
    Public startInsertDateTime As Boolean

    Private _timeDifference As String
    Public fileNameToSave As String
    Friend isDisposing As Boolean
#End Region

#Region " Property Variables "

    Private _TitleText As String
    Private _programName As String
    'Flag to show whether communication data is currently being logged
    ' to a disk file.
    Private _isLogging As Boolean
    ''' <summary>
    ''' Keep this in step with the DefaultValue(2000) attribute on the property.
    ''' </summary>
    Private _HistoryDepthOfDataCommunication As Integer = 2000

#End Region

#Region "Public Constructors"

    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()
        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

#End Region

#Region "Protected Variables"

    Private writeToMemory As Boolean
    'Variables to control displaying the Message dialog that signals problems with writing data
    ' to disk, so that the dialog is not opened repeatedly without delay.
    Private WriteDataToDiskErrorMessageShown As Boolean
    Private WriteDataToDiskErrorMessageTime As Long
    Private writeDataToDiskErrorMessageThread As Thread

    Private myPerm As System.Security.Permissions.FileIOPermission
    Private logStreamFile As System.IO.FileStream

#End Region

#Region "Design-Time Properties"

    ''' <summary>
    ''' These properties forward to LogFormXmlHelperClass1, which must be assigned before any of
    ''' them is read or set.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property showClockTime() As Boolean
        Get
                Return LogFormXmlHelperClass1.ShowClockTime
            End Get
            Set(ByVal Value As Boolean)
                LogFormXmlHelperClass1.ShowClockTime = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property showLoggingTime() As Boolean
        Get
                Return LogFormXmlHelperClass1.ShowLoggingTime
            End Get
            Set(ByVal Value As Boolean)
                LogFormXmlHelperClass1.ShowLoggingTime = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property isAutoResetTime() As Boolean
        Get
                Return LogFormXmlHelperClass1.IsAutoResetTime
            End Get
            Set(ByVal Value As Boolean)
                LogFormXmlHelperClass1.IsAutoResetTime = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property isAutoInsertDateTime() As Boolean
        Get
                Return LogFormXmlHelperClass1.IsAutoInsertDateTime
            End Get
            Set(ByVal Value As Boolean)
                LogFormXmlHelperClass1.IsAutoInsertDateTime = Value
            End Set
        End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property timeDifference() As String
        Get
            Return _timeDifference
        End Get
        Set(ByVal Value As String)
            _timeDifference = Value
        End Set
    End Property


    <System.ComponentModel.Browsable(False)> _
    Public Property IsLogging() As Boolean
        Get
            Return _isLogging
        End Get
        Set(ByVal Value As Boolean)
            ' Menu check and toolbar button follow the flag here, so they stay in step wherever
            ' IsLogging is set.
            _isLogging = Value
            MenuLog.Checked = Value
            TBarBtnLog.Pushed = Value
            ' DoEvents processes pending messages, so other event handlers can run inside this
            ' setter.
            System.Windows.Forms.Application.DoEvents()
        End Set
    End Property


    ' History depth of the communication data (default 2000).
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Category("Debug settings")> _
    <System.ComponentModel.DefaultValue(2000)> _
    <System.ComponentModel.Description("Indicates the History Depth of the Communication Settings.")> _
    Public Property HistoryDepthOfDataCommunication() As Int32
        Get
            Return _HistoryDepthOfDataCommunication
        End Get
        Set(ByVal Value As Int32)
            _HistoryDepthOfDataCommunication = Value
        End Set
    End Property


#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Set on load so the first session starts with a duration reset and a header. ResetData sets
    ''' them again after a clear.
    ''' </summary>
    Private Sub LogForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' We do want to reset the loggingDuration time at the beginning
        '  of each loggingsession ;-)
        startResetLoggingDuration = True
        startInsertDateTime = True

    End Sub

    Private Sub LogForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' check is logging activ
        If IsLogging And Not isDisposing Then
            If System.Windows.Forms.MessageBox.Show("Data is still logging. Do you realy want to close?", "Data still logging. Closing?", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                ' cancel closing
                e.Cancel = True
                Return
            Else
                StopLogging()
            End If
        End If
    End Sub

    ' Appends the data to the log file. On an IOException an error message
    ' is shown (at most once per minute).
    Public Sub WriteDataToDisk(ByVal data As String)
        Try
            ' AppendAllText opens and closes the file on every call. Only IOException is caught;
            ' any other exception reaches the caller.
            System.IO.File.AppendAllText(fileNameToSave, data)
        Catch ex As System.IO.IOException
            WriteDataToDiskErrorMessage()
        End Try
    End Sub

    Public Sub WriteDataToDiskErrorMessage()
        ' Show the Message dialog in its own thread, but not
        ' repeatedly without delay.
        If Not WriteDataToDiskErrorMessageShown Then
            ' The time stored below is the start plus one minute. The Shown flag also blocks a
            ' second box while the first is open.
            If WriteDataToDiskErrorMessageTime < DateTime.Now.Ticks Then
                WriteDataToDiskErrorMessageShown = True
                writeDataToDiskErrorMessageThread = New Thread(AddressOf WriteDataToDiskErrorMessageInvoke)
                writeDataToDiskErrorMessageThread.IsBackground = True
                writeDataToDiskErrorMessageThread.Name = "writeDataToDiskErrorMessageThread"
                writeDataToDiskErrorMessageThread.Start()
                ' Avoid starting a new thread before 60 sec has passed after starting
                WriteDataToDiskErrorMessageTime = DateTime.Now.Ticks + TimeSpan.TicksPerMinute
            End If
        End If
    End Sub

    Public Sub WriteDataToDiskErrorMessageInvoke()
        ' This runs on its own background thread with no owner form. Show blocks that thread until
        ' the user closes the box, and only then is the flag cleared.
        System.Windows.Forms.MessageBox.Show("Logfile deleted or file path not available (network path)", "Logging", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
        WriteDataToDiskErrorMessageShown = False
    End Sub

    Private Delegate Sub InsertStringDelegate(ByVal text As String)
    Public Sub InsertString(ByVal text As String)
        ' Append the text to the Richtextbox window; calls from other
        ' threads are passed to the form's thread.
        If Me.txtLog.InvokeRequired Then
            Dim del As New InsertStringDelegate(AddressOf InsertString)
            ' BeginInvoke does not wait. Calls from one thread still arrive in order because they
            ' are queued in order.
            Me.BeginInvoke(del, New Object() {text})
        Else
            Me.txtLog.AppendText(text)
        End If
    End Sub


    ' Populates the txtLog control with current Date and Time.
    Public Sub InsertDateTime()
        ' insert DateTime by a Delegate
        Dim del As New MethodInvoker(AddressOf Me._InsertDateTime)
        ' The header is always queued, even on the form's thread. Text appended directly in the
        ' same handler afterwards shows above the header. This needs the form's window handle to
        ' exist.
        Me.BeginInvoke(del)
    End Sub

    Private Sub _InsertDateTime()
        ' Add/Insert a Header with Date/Time into the Logwindow
        txtLog.AppendText("************************" + ControlChars.NewLine)
        txtLog.AppendText("Date: " + Now.ToShortDateString() + ControlChars.NewLine + _
                "Time: " + Now.ToLongTimeString() + ControlChars.NewLine)
        txtLog.AppendText("************************" + ControlChars.NewLine)
    End Sub

    ' Shows Clocktime and/or LoggingTime and time difference if set
    Public Function GetTimeFormats() As String
        Dim buildTime As New System.Text.StringBuilder

        ' Output shapes: "Clock: dd.MM.yyyy - HH:mm:ss.fff - Duration: ... (+s.fff) - " or
        ' "Duration: ... (+s.fff) - ". It is an empty string when neither format is on.
        If showClockTime Then
            buildTime.Append(GetClockTimeString())
            If showLoggingTime Then
                buildTime.Append(" - ")
                buildTime.Append(GetLoggingTimeString())
            End If
            buildTime.Append(GetTimeDifferenceString())
            buildTime.Append(" - ")
        Else
            If showLoggingTime Then
                buildTime.Append(GetLoggingTimeString())
                buildTime.Append(GetTimeDifferenceString())
                buildTime.Append(" - ")
            Else
                ' Even with no time shown, the difference is still updated. When a format is
                ' switched on later, the next "(+...)" then measures from the last message, not
                ' from the last shown one.
                CalcTimeDifference()
            End If
        End If

        Return buildTime.ToString()

    End Function

    ' Calculates the time difference to the previous message
    Private Sub CalcTimeDifference()
        Dim logTimeElapsed As DateTime

        ' The read, subtract and update of communicationDateTimeOld must run as one step.
        ' Otherwise two callers could both measure from the same previous message.
        SyncLock Me
            Dim communicationDateTimeNew As System.TimeSpan
            Dim communicationDateTimeDifference As System.TimeSpan

            Try
                ' startTime holds the tick count of Now at the last reset, so this yields a
                ' DateTime counted up from the year 1 by the elapsed time. Its Day therefore
                ' starts at 1, not 0. If the clock is set back before the reset time, the result
                ' would fall below year 1 and Subtract throws ArgumentOutOfRangeException.
                logTimeElapsed = Now.Subtract(startTime)
            Catch ex As ArgumentOutOfRangeException
                ' This exception is usually triggered if the user set the computer clock
                ' back, which also resets StartTime
                ResetLoggingDuration()
            End Try
            ' Compute the time span between the logging duration of this message
            ' and the logging duration of the previous message.
            ' If a negative time span, set timeDifference to zero
            communicationDateTimeNew = New System.TimeSpan(logTimeElapsed.Day, logTimeElapsed.Hour, logTimeElapsed.Minute, logTimeElapsed.Second, logTimeElapsed.Millisecond)
            ' The new and old spans are built the same way in ResetLoggingDuration, so the extra
            ' day from the 1-based Day cancels out. Example: old 1d 00:00:05.200 and new 1d
            ' 00:00:07.450 give "2.250". Anything below a millisecond is dropped.
            communicationDateTimeDifference = communicationDateTimeNew.Subtract(communicationDateTimeOld)
            ' Update old communication timestamp
            communicationDateTimeOld = communicationDateTimeNew

            If communicationDateTimeDifference.Ticks >= 0 Then
                timeDifference = Format(communicationDateTimeDifference.TotalSeconds, "#0.000")
            Else
                timeDifference = "0.000"
            End If
        End SyncLock
    End Sub

    Private Function GetTimeDifferenceString() As String
        CalcTimeDifference()
        Return " (+" + timeDifference + ")"
    End Function

    Private Function GetLoggingTimeString() As String
        Dim logDurationText As String
        Dim timeSpanElapsed As DateTime

        Try
            timeSpanElapsed = Now.Subtract(startTime)
        Catch ex As ArgumentOutOfRangeException
            'This exception is usually triggered if the user set the computer clock
            ' back, which also resets StartTime
            ResetLoggingDuration()
        End Try

        ' Day 1 means less than one whole day has elapsed since the reset. Example: 90 s after a
        ' reset gives "Duration: 00:01:30.000". 26 h gives Day 2 and "Duration: 1:02:00:00.000".
        If timeSpanElapsed.Day = 1 Then
            logDurationText = "Duration: " + Format(timeSpanElapsed, "HH:mm:ss.") + Format(timeSpanElapsed.Millisecond, "000")
        Else
            logDurationText = "Duration: " + CStr(timeSpanElapsed.Day - 1) + ":" + Format(timeSpanElapsed, "HH:mm:ss.") + Format(timeSpanElapsed.Millisecond, "000")
        End If

        Return logDurationText
    End Function

    ' Show the ClockTime based on system clock
    Private Function GetClockTimeString() As String
        Return "Clock: " + Format(Now, "dd.MM.yyyy - HH:mm:ss.") + Format(Now.Millisecond, "000")
    End Function
    ' Sets new startTime and communicationTime
    Public Sub ResetLoggingDuration()
        ' Storing Now as a TimeSpan of ticks is what lets Now.Subtract(startTime) return the
        ' elapsed time as a DateTime.
        startTime = New System.TimeSpan(Now.Ticks)
        ' Also reset the old communication time
        Dim communicationDateTime As DateTime = Now.Subtract(startTime)
        ' Built the same way as the new span in CalcTimeDifference, so the first difference after
        ' a reset counts from the reset itself.
        communicationDateTimeOld = New System.TimeSpan(communicationDateTime.Day, communicationDateTime.Hour, communicationDateTime.Minute, communicationDateTime.Second, communicationDateTime.Millisecond)
    End Sub

    ' Stores the RS232 instance and shows the form.
    Public Shadows Sub Show(ByVal instanceOfRS232 As RS232)
        ' Shadows hides Form.Show by name. A caller holding a plain Form reference gets the base
        ' Show, and RS232Instanz stays unset.
        RS232Instanz = instanceOfRS232
        MyBase.Show()
        Me.Refresh()
    End Sub

    ' Clears the data displayed in the RichTextBox control txtLog.
    Public Sub ClearRS232Text()
        txtLog.Clear()
    End Sub

    ' Clears the data display and sets the flags for a new logging session.
    Public Sub ResetData()
        ' The window is cleared whatever the options are. Only the flags for a new session depend
        ' on them.
        If isAutoResetTime Then
            ' We do want to reset the loggingDuration time on a reset ;-)
            startResetLoggingDuration = True
        End If
        If isAutoInsertDateTime Then
            ' We do want to insert the Date/Time header on a reset ;-)
            startInsertDateTime = True
        End If
        ' Clears any existing communication text already displayed on the user's screen
        ClearRS232Text()
    End Sub

    ' Shows the SaveFileDialog if no file is chosen yet and sets IsLogging
    ' and the check marks based on the result.
    Public Sub StartLogging()
        ' If IsLogging is already true, do a reset (stop, start).
        If IsLogging Then
            StopLogging()
        End If

        ' No log file chosen yet
        If fileNameToSave Is Nothing Then
            ' Display file dialog for the user to choose the log file
            ShowSaveFileDialog()
        End If

        If fileNameToSave IsNot Nothing Then
            Try
                IsLogging = True
            Catch ex As System.IO.IOException
                System.Windows.Forms.MessageBox.Show(ex.Message, "Logging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                StopLogging()
            End Try
        End If

        If IsLogging Then
            MenuLog.Checked = True
            TBarBtnLog.Pushed = True
        Else
            MenuLog.Checked = False
            TBarBtnLog.Pushed = False
        End If

    End Sub

    ' Ends writing communication data to disk.
    Public Sub StopLogging()
        IsLogging = False
        MenuLog.Checked = False
        TBarBtnLog.Pushed = False
    End Sub

#Region "Event Procedures"
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' The cases rely on button order: 0 Save, 1 separator, 2 Log, 3 Clear. Reordering
        ' ToolBar1.Buttons changes what each button does.
        Select Case Me.ToolBar1.Buttons.IndexOf(e.Button)
            Case 0
                Me.MenuSaveAllAs.PerformClick()
            Case 2
                Me.MenuLog.PerformClick()
            Case 3
                Me.MenuClearWindow.PerformClick()
        End Select
    End Sub

    Private Sub MenuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuNew.Click
        If IsLogging Then
            ' ShowSaveFileDialog stops logging first if the user agrees. Clicking MenuLog again
            ' then restarts it with the new file.
            If ShowSaveFileDialog() = System.Windows.Forms.DialogResult.OK Then
                If System.Windows.Forms.MessageBox.Show("Do you want to continue logging in the new file?", "Continue logging?", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    Me.MenuLog.PerformClick()
                End If
            End If
        Else
            ShowSaveFileDialog()
        End If
    End Sub

    Private Sub mnuFilePrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            System.Windows.Forms.MessageBox.Show("No printers are installed!", "Print error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim printDlg As New PrintDialog
        Try

            printDlg.Document = Me.pdoc
            If printDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The text is copied only after OK, so the printout holds the window content at
                ' that moment. PrintPage reads txtDocument, not txtLog.
                txtDocument = Me.txtLog.Text
                pdoc.Print()
            End If

        Catch Ex As Exception
            System.Windows.Forms.MessageBox.Show("An error occurred while trying to print the document. Make sure you currently have access to a printer. A printer must be connected and accessible.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    'Filename menuItem then Print Preview
    Private Sub mnuFilePrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrintPreview.Click
        Dim printPreview As New PrintPreviewDialog

        Try
            txtDocument = Me.txtLog.Text
            printPreview.Document = Me.pdoc
            printPreview.WindowState = FormWindowState.Maximized
            printPreview.ShowDialog()

        Catch Ex As Exception
            System.Windows.Forms.MessageBox.Show("An error occurred while trying to load the document for Print Preview. Make sure you currently have access to a printer. A printer must be connected and accessible for Print Preview to work.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    'Filename menuItem then Page Setup
    Private Sub mnuFilePageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePageSetup.Click
        Dim pgSetup As New PageSetupDialog

        pgSetup.Document = Me.pdoc
        pgSetup.PageSettings = Me.pdoc.DefaultPageSettings

        'Handle whether to update the Documents PageSettings based on what happens in Dialog.
        If pgSetup.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.pdoc.DefaultPageSettings = pgSetup.PageSettings
            pgSetup.PageSettings.Margins = System.Drawing.Printing.PrinterUnitConvert.Convert(pgSetup.PageSettings.Margins, System.Drawing.Printing.PrinterUnit.ThousandthsOfAnInch, System.Drawing.Printing.PrinterUnit.HundredthsOfAMillimeter)
        End If

        pgSetup = Nothing
    End Sub


    'Prints the text of the log window page by page
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage
        ' Static keeps the position between PrintPage calls of one job. It is reset to 0 after the
        ' last page so the next print or preview starts at the beginning.
        Static m_intCurrentChar As Integer
        'Declare all the variables needed for this
        Dim printFont As New Font(FontFamily.GenericMonospace, 12)
        Dim tHeight, tWidth, marginLeft, marginTop, linesPerPage As Integer
        Dim layoutRectangle As System.Drawing.RectangleF
        Dim sf As StringFormat
        Dim iChars As Integer
        Dim iLines As Integer

        With Me.pdoc.DefaultPageSettings


            tHeight = .PaperSize.Height - .Margins.Top - .Margins.Bottom
            tWidth = .PaperSize.Width - .Margins.Left - .Margins.Right
            marginLeft = .Margins.Left
            marginTop = .Margins.Top

        End With

        'Switch accordingly depending on Orientation...
        If Me.pdoc.DefaultPageSettings.Landscape Then
            Dim tmp As Integer = tHeight
            tHeight = tWidth
            tWidth = tmp
        End If

        linesPerPage = CInt(tHeight / printFont.Height)

        layoutRectangle = New RectangleF(marginLeft, marginTop, tWidth, tHeight)

        ' LineLimit lays out only whole lines. A line cut off at the bottom is neither drawn nor
        ' counted in iChars, so the next page starts with it.
        sf = New StringFormat(StringFormatFlags.LineLimit)

        ' Mid is 1-based, hence +1. Measuring with the same size and format as the draw below
        ' makes iChars match what was drawn.
        e.Graphics.MeasureString(Mid(txtDocument, m_intCurrentChar + 1), printFont, New SizeF(tWidth, tHeight), sf, iChars, iLines)
        e.Graphics.DrawString(Mid(txtDocument, m_intCurrentChar + 1), printFont, Brushes.Black, layoutRectangle, sf)

        m_intCurrentChar += iChars

        'More pages to print?
        If m_intCurrentChar < txtDocument.Length Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            m_intCurrentChar = 0
        End If

    End Sub


    Private Sub MenuClearWindow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuClearWindow.Click
        ResetData()
    End Sub

    ' Turn the data logging function on and off.
    Private Sub MenuLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLog.Click
        LoggingSwitch()
    End Sub


    Private Sub LoggingSwitch()
        ' The switch is keyed on MenuLog.Checked, which the IsLogging setter keeps equal to the
        ' flag.
        If MenuLog.Checked Then
            ' Logging is on and needs to be turned off
            StopLogging()
        Else
            ' Logging is off and needs to be turned on;
            ' StartLogging displays the SaveFileDialog window if needed
            StartLogging()
        End If
    End Sub

	
    ' Shows the save file dialog and writes all displayed data to the chosen file.
    Private Sub MenuSaveAllAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSaveAllAs.Click
        If ShowSaveFileDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                SaveAllData()
                System.Windows.Forms.MessageBox.Show("Log file saved!", Me.Text)
            Catch exp As IO.IOException
                MessageBox.Show(exp.Message)
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        Else
            MessageBox.Show("Log file not saved!")
        End If
    End Sub

    Private Sub MenuClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuClose.Click
        Me.Close()
    End Sub


    ' Turns on the reset flag for the logging duration.
    Private Sub MenuResetTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuResetTime.Click
        startResetLoggingDuration = True
    End Sub


    ' Turn Clock Time Show function on and off and save the state
    ' as a default value setting.
    Private Sub MenuClockTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptionsTimeFormatsClockTime.Click
        ' The check mark is flipped first and the property and setting copy it. My.Settings.Save
        ' keeps the choice for the next start, when the designer reads it back into Checked.
        mnuOptionsTimeFormatsClockTime.Checked = Not mnuOptionsTimeFormatsClockTime.Checked
        showClockTime = mnuOptionsTimeFormatsClockTime.Checked
        My.MySettings.Default.MenuClockTime = mnuOptionsTimeFormatsClockTime.Checked
        My.Settings.Save()
    End Sub


    Private Sub MenuLoggingTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptionsTimeFormatsDuration.Click
        mnuOptionsTimeFormatsDuration.Checked = Not mnuOptionsTimeFormatsDuration.Checked
        showLoggingTime = mnuOptionsTimeFormatsDuration.Checked
        My.MySettings.Default.MenuLoggingTime = mnuOptionsTimeFormatsDuration.Checked
        My.Settings.Save()
    End Sub

    Private Sub MenuAutoResetTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAutoResetTime.Click
        MenuAutoResetTime.Checked = Not MenuAutoResetTime.Checked
        isAutoResetTime = MenuAutoResetTime.Checked
    End Sub

    Private Sub MenuAutoInsertDateTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAutoInsertDateTime.Click
        mnuAutoInsertDateTime.Checked = Not mnuAutoInsertDateTime.Checked
        isAutoInsertDateTime = mnuAutoInsertDateTime.Checked
    End Sub


    Private Sub MenuSaveSettingsAsXML_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSaveSettingsAsXML.Click
        If MenuSaveSettingsAsXML.Checked Then
            ' Toggle the form's setting to be saved flag
            MenuSaveSettingsAsXML.Checked = False
        Else
            MenuSaveSettingsAsXML.Checked = True ' Toggle the form's setting to be saved flag
        End If

    End Sub

    Private Sub MenuInsertDateTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuInsertDateTime.Click
        InsertDateTime()
    End Sub

    ' Stores the file name chosen in the SaveFileDialog and updates the title.
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' FileOk fires before ShowDialog returns, so fileNameToSave is already the new name when
        ' ShowSaveFileDialog checks File.Exists.
        fileNameToSave = SaveFileDialog1.FileName
        SetTitle()
    End Sub

    ' Displays the SaveFileDialog window. Logging has to be stopped first.
    ' If the chosen file exists, the user decides whether the data is
    ' appended to it or the file is overwritten.
    '
    ' Returns OK if the user clicks the OK button in the SaveFileDialog,
    ' otherwise Cancel.
    Private Function ShowSaveFileDialog() As System.Windows.Forms.DialogResult
        If IsLogging Then
            ' The default button is No. PerformClick toggles MenuLog, and since logging is on
            ' here, that stops it.
            If System.Windows.Forms.MessageBox.Show("You have to stop logging first.Do you want to stop logging?", "Stop logging?", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                Me.MenuLog.PerformClick()
            End If
        End If

        ' This is still true if the user answered No, so no file is chosen while logging runs.
        If IsLogging Then
            System.Windows.Forms.MessageBox.Show("Data couldn't be saved! Please stop logging first!", "Not saved!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return System.Windows.Forms.DialogResult.Cancel
        Else
            ' OverwritePrompt is off on this dialog. The append-or-overwrite question below is the
            ' only prompt for an existing file. If the file does not exist, AppendToFile keeps its
            ' previous value.
            If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' If file already exists, check to see if user wants to append data to file
                If System.IO.File.Exists(fileNameToSave) Then
                    If System.Windows.Forms.MessageBox.Show("Do you want to append the log to the log-file?", "Append to log-file?", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                        AppendToFile = True
                    Else
                        ' If user doesn't want to append data to file, toggle AppendToFile Boolean to False
                        ' and empty the file, since logging only ever appends to it
                        AppendToFile = False
                        System.IO.File.WriteAllText(fileNameToSave, "")
                    End If
                End If
                Return System.Windows.Forms.DialogResult.OK
            Else
                Return System.Windows.Forms.DialogResult.Cancel
            End If
        End If

    End Function

    Public Sub SaveAllData()
        Dim zeileAktuell As Integer

        'Der Text wird als Array von Zeilen geholt
        'Nun kann man diesen durchgehen und in eine Datei schreiben :-)
        Dim vorab As String() = txtLog.Lines

        ' Both branches end every line, including the last, with a newline. Empty text appends
        ' nothing, while overwrite leaves an empty file.
        If AppendToFile Then
            For zeileAktuell = 0 To (vorab.Length - 1)
                System.IO.File.AppendAllText(fileNameToSave, vorab(zeileAktuell) + ControlChars.NewLine)
            Next
        Else
            System.IO.File.WriteAllLines(fileNameToSave, vorab)
        End If

    End Sub

    ' Opens the vendor's web site in the user's browser.
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Click
        System.Diagnostics.Process.Start("http://www.vendor-site.example")
    End Sub

    ' Sets the program name and updates the window title.
    Public Sub SetTitle(ByVal programName As String)
        _programName = programName

        SetTitle()

    End Sub

    Public Sub SetTitle()
        Dim newtitleText As String = GenerateTitleText()

        ' The title is only set when its text changes, which skips the blocking Invoke for
        ' repeated calls.
        If Not _TitleText = newtitleText Then
            _TitleText = newtitleText
            If Not Me.InvokeRequired Then
                _SetTitle()
            Else
                Me.Invoke(New MethodInvoker(AddressOf _SetTitle))
            End If
        End If
    End Sub

    Private Sub _SetTitle()
        Me.Text = _TitleText
    End Sub

    Private Function GenerateTitleText() As String

        If (fileNameToSave Is Nothing) OrElse ((fileNameToSave.Equals(""))) Then
            ' not logging to file
            If (RS232Instanz Is Nothing) Then
                Return _programName
            Else
                ' The literal "SerCom - Unknown device name" counts as no name. Example: COM3 at
                ' 9600 logging to a.log gives "<program> (COM3, Baud:9600) - a.log".
                If (RS232Instanz.DeviceName Is Nothing) OrElse ((RS232Instanz.DeviceName.Equals(""))) OrElse (RS232Instanz.DeviceName.Equals("SerCom - Unknown device name")) Then
                    Return _programName + " (COM" + CStr(RS232Instanz.COMPort) + ", Baud:" + CStr(RS232Instanz.COMBaudRate) + ")"
                Else
                    Return _programName + " - " + RS232Instanz.DeviceName
                End If
            End If
        Else
            ' logging to file
            If RS232Instanz Is Nothing Then
                Return _programName + " - " + System.IO.Path.GetFileName(fileNameToSave)
            Else
                If (RS232Instanz.DeviceName Is Nothing) OrElse ((RS232Instanz.DeviceName.Equals(""))) OrElse (RS232Instanz.DeviceName.Equals("SerCom - Unknown device name")) Then
                    Return _programName + " (COM" + CStr(RS232Instanz.COMPort) + ", Baud:" + CStr(RS232Instanz.COMBaudRate) + ") - " + System.IO.Path.GetFileName(fileNameToSave)
                Else
                    Return _programName + " (COM" + CStr(RS232Instanz.COMPort) + ", Baud:" + CStr(RS232Instanz.COMBaudRate) + ") - " + RS232Instanz.DeviceName + " - " + System.IO.Path.GetFileName(fileNameToSave)
                End If
            End If
        End If
    End Function

#End Region

#End Region

End Class
