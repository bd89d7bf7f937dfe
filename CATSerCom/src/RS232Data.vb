Imports System.ComponentModel

Public Class RS232Data

    Private disposingActive As Boolean

    Public Sub New()

        MyBase.New()

        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)

        MyClass.New()

        'Erforderlich zur Unterstützung des Windows Form-Designers
        Container.Add(Me)

    End Sub

    <Browsable(False)>
    Friend WriteOnly Property RS232EventHandle() As RS232
        Set(value As RS232)
            ' Must be set before the form loads, because Load attaches the event handlers and
            ' reads the settings keys from this instance.
            RS232Instanz = value
        End Set
    End Property

    Private numberReading As Int32
    Private numberSending As Int32
    Private echoReceived As Boolean
    Private dataStreamWriter As System.IO.StreamWriter

    ' Definition und Prototyp des Delegaten
    Private Delegate Sub UpdateCommunicationTextboxDelegate(
            ByVal text As String, ByVal color As Drawing.Color, ByVal answerTimeMax As Integer)
    ' Instanz des Delegaten
    Private answerRawDataFromCOM1 As New UpdateCommunicationTextboxDelegate(AddressOf UpdateCommunicationTextbox)
    ''' <summary>
    ''' All three delegates call the same method. Only the colour passed with them tells the kinds
    ''' of traffic apart.
    ''' </summary>
    Private answerFromCOM1 As New UpdateCommunicationTextboxDelegate(AddressOf UpdateCommunicationTextbox)
    Private sendingToCOM1 As New UpdateCommunicationTextboxDelegate(AddressOf UpdateCommunicationTextbox)

    <Browsable(False)>
    Private Property answerTimeMax As Integer
        Get
            Return LogFormXmlHelperClass1.AnswerTimeMax
        End Get
        Set(value As Integer)
            ' The value lives on LogFormXmlHelperClass1, so it is saved with the XML settings. It
            ' is replaced when LoadSettings creates or loads a new helper.
            Threading.Interlocked.Exchange(LogFormXmlHelperClass1.AnswerTimeMax, value)
        End Set
    End Property

    Private Sub UpdateCommunicationTextbox(
        ByVal data As String,
        ByVal color As Drawing.Color, ByVal answerTimeMax As Integer)

        ' Updates are queued with BeginInvoke, so they can arrive after Stop or Dispose. This
        ' check drops them instead of touching the log or RS232Instanz.
        If Not (isDisposing Or Not LogDataHandlerAdded) Then
            ' Cursor an das Ende setzen und anhängen
            txtLog.Select(txtLog.TextLength, 0)
            ' The colour is set at the end so that it applies to the appended text. The
            ' colour also selects the statistics branch below.
            txtLog.SelectionColor = color
            txtLog.AppendText(data)

            'activate the timer to be able to measure the time until there is the next answer
            If Equals(color, Drawing.Color.Blue) Then
                ' Data receive from COM
            ElseIf Equals(color, Drawing.Color.Red) Then
                ' Answer from COM
                numberReading += 1
                LblNumberReading.Text = CStr(numberReading)

                'update handshake and echo time
                If Not echoReceived Then
                    ' The flag is cleared by each send, so the first reply after a send is timed
                    ' as echo and any further replies as handshake.
                    echoReceived = True
                    'echo
                    If answerTimeMax > CInt(LblEchoTimeMax.Text) Then
                        LblEchoTimeMax.Text = CStr(answerTimeMax)
                    End If
                Else
                    'handshake
                    If answerTimeMax > CInt(LblHandshakeTimeMax.Text) Then
                        LblHandshakeTimeMax.Text = CStr(answerTimeMax)
                    End If
                End If
            Else
                ' Sending to COM
                numberSending += 1
                LblNumberSending.Text = CStr(numberSending)
                echoReceived = False
            End If

            If IsLogging Then
                'write to disk
                WriteDataToDisk(data)
            End If

            'reset the statistics but only if the Statistics Display is shown
            If RS232Instanz.HistoryDepthOfDataCommunication < numberReading + numberSending Then
                ' When sent plus received messages exceed the history depth, both the counters and
                ' the text are cleared. For example, with a depth of 100, the 101st message (say
                ' 60 sent and 41 read) empties the window.
                ClearRS232Statistics()
                ClearRS232Text()
            End If
        End If
    End Sub

    Private Sub RS232Instanz_RawDataFromCOM(antwort As Byte)
        ' Each raw byte becomes one character. This path has no disposing check of its own and
        ' relies on the one in UpdateCommunicationTextbox.
        Me.BeginInvoke(answerRawDataFromCOM1, Chr(antwort).ToString, Drawing.Color.Blue, answerTimeMax)
    End Sub

    Private Sub RS232Instanz_AnswerFromCOM(ByVal antwort As String)
        If Not isDisposing AndAlso LogDataHandlerAdded Then
            If startInsertDateTime Then
                ' The flag is cleared first so the date stamp is inserted only once, on the first
                ' message after loading.
                startInsertDateTime = False
                InsertDateTime()
            End If
            If startResetLoggingDuration Then
                startResetLoggingDuration = False
                ResetLoggingDuration()
            End If

            'add the time formats
            antwort = GetTimeFormats() & "Reading: " & antwort & vbCrLf

            'calc answertime
            answerTimeMax = CInt(CDbl(timeDifference) * 1000)

            ' answerTimeMax is the reply time in milliseconds. timeDifference is read in the
            ' current culture, which Format wrote it in, so "0.125" seconds becomes 125. The
            ' update is skipped once Dispose has set disposingActive.
            If Not disposingActive Then Me.BeginInvoke(answerFromCOM1, antwort, Drawing.Color.Red, answerTimeMax)
        End If
    End Sub

    Private Sub RS232Instanz_SendingToCOM(ByVal antwort As String)
        If Not isDisposing AndAlso LogDataHandlerAdded Then
            If startInsertDateTime Then
                startInsertDateTime = False
                InsertDateTime()
            End If
            If startResetLoggingDuration Then
                startResetLoggingDuration = False
                ResetLoggingDuration()
            End If

            'add the time formats
            antwort = GetTimeFormats() & "Sending: " & antwort & vbCrLf

            If Not disposingActive Then Me.BeginInvoke(sendingToCOM1, antwort, Drawing.Color.Green, answerTimeMax)
        End If
    End Sub

    ''' <summary>
    ''' Handlers are added after LoadSettings. Events arriving before LogDataHandlerAdded is set are
    ''' ignored.
    ''' </summary>
    Private Sub DataRS232_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        'set a flag to create "first datetime stamp" when first RS232 code is received
        startResetLoggingDuration = True
        startInsertDateTime = True

        'make menu points visible
        MenuResetTime.Visible = True
        mnuAutoInsertDateTime.Visible = True
        mnuOptionsTimeFormats.Visible = True
        mnuOptionsSeperator1.Visible = True
        mnuOptionsSeperator2.Visible = True

        'load the last settings for the max. answer time
        LoadSettings()

        'Set title
        SetTitle("Data Communication")

        ' Gesendete und empfangene Zeichen anzeigen
        AddHandler RS232Instanz.SendingToCOM, AddressOf RS232Instanz_SendingToCOM
        AddHandler RS232Instanz.AnswerFromCOM, AddressOf RS232Instanz_AnswerFromCOM
        AddHandler RS232Instanz.RawDataFromCOM, AddressOf RS232Instanz_RawDataFromCOM

        'flag for Dispose
        LogDataHandlerAdded = True
    End Sub

    Private Sub RS232Data_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        'automatically save the form location
        SaveSettings()
    End Sub

    ''' <summary>
    ''' The default "0" keeps the later CInt on these labels valid.
    ''' </summary>
    Public Sub LoadMaxAnswerTime()
        'Read and display 
        LblEchoTimeMax.Text = GetSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
                                        "Max. answer time of Data Communication", "Echo", "0")
        LblHandshakeTimeMax.Text = GetSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
                                              "Max. answer time of Data Communication", "Handshake", "0")
    End Sub

    Public Sub SaveMaxAnswerTime()
        'Save 
        SaveSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
                    "Max. answer time of Data Communication", "Echo", LblEchoTimeMax.Text)
        SaveSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
                    "Max. answer time of Data Communication", "Handshake", LblHandshakeTimeMax.Text)
    End Sub

    Public Overloads Sub LoadSettings()
        ' Read first, because this flag decides whether the max answer times come from the XML
        ' file or the registry.
        MenuSaveSettingsAsXML.Checked = CBool(GetSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
                                                       "Menu",
                                                       "MenuSaveSettingsAsXML",
                                                       CStr(MenuSaveSettingsAsXML.Checked)))

        LogFormXmlHelperClass1 = New LogFormXmlHelperClass

        ' Only GeneralApplicationException is handled, by writing the defaults. Other exceptions
        ' propagate to Load.
        Try
            'LOAD SETTINGS FROM FILE SETTINGS FILE
            If RS232.CheckIfFileExists(RS232Instanz.GetAssemblyPath() & "RS232DataSettings.xml") Then
                'Settings file exists
                LogFormXmlHelperClass1 =
                CType(CAT.XML.ObjectXMLSerializer.Load(LogFormXmlHelperClass1,
                                             RS232Instanz.GetAssemblyPath() & "RS232DataSettings.xml"), LogFormXmlHelperClass)

                'the xml file needs to be loaded first to determine if the is visible or not
                mnuOptionsTimeFormatsClockTime.Checked = showClockTime
                mnuOptionsTimeFormatsDuration.Checked = showLoggingTime
                MenuAutoResetTime.Checked = isAutoResetTime
                mnuAutoInsertDateTime.Checked = isAutoInsertDateTime
                ' With XML saving switched off, the max answer times were saved to the registry.
                If Not MenuSaveSettingsAsXML.Checked Then LoadMaxAnswerTime()
            Else
                'Settings file does not exist - load from registry
                LoadMaxAnswerTime()
                ' Without an XML file, the menu states are the source of the options.
                showClockTime = mnuOptionsTimeFormatsClockTime.Checked
                showLoggingTime = mnuOptionsTimeFormatsDuration.Checked
                isAutoResetTime = MenuAutoResetTime.Checked
                isAutoInsertDateTime = mnuAutoInsertDateTime.Checked
            End If
        Catch ex As RS232Exception.GeneralApplicationException
            'No XML settings file exists on disk - Save the default settings
            SaveSettings()
        End Try

        '===== Load Form location ===================================
        LoadFormLocation()
    End Sub

    ''' <summary>
    ''' Form location and the XML flag always go to the registry. Only the max answer times switch
    ''' between XML and the registry.
    ''' </summary>
    Public Overloads Sub SaveSettings()
        '===== Save Form location ===================================
        SaveFormLocation()

        '===== Save Max Answer Times ================================
        SaveSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
                    "Menu",
                    "MenuSaveSettingsAsXML",
                    CStr(MenuSaveSettingsAsXML.Checked))

        If MenuSaveSettingsAsXML.Checked Then
            CAT.XML.ObjectXMLSerializer.Save(LogFormXmlHelperClass1,
                                             RS232Instanz.GetAssemblyPath() & "RS232DataSettings.xml")
        Else
            'Save the max answer times to registry
            SaveMaxAnswerTime()
        End If
    End Sub

    ''' <summary>
    ''' Size is keyed by program and device, but the desktop location by program only, so every
    ''' device of one program shares a position.
    ''' </summary>
    Public Sub LoadFormLocation()
        'Load Height and Width from Registry
        Me.Height =
            CInt(GetSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
            "Location of Data Communication", "Height", CStr(Me.Height)))
        Me.Width =
            CInt(GetSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
            "Location of Data Communication", "Width", CStr(Me.Width)))

        'Load the location which was saved with "DesktopLocation"
        Dim pointDisp As New Point
        pointDisp.X = CInt(GetSetting(RS232Instanz.ProgramNameWhichUsesSerCom, "Location of Data Communication", "DesktopLocationX", "0"))
        pointDisp.Y = CInt(GetSetting(RS232Instanz.ProgramNameWhichUsesSerCom, "Location of Data Communication", "DesktopLocationY", "0"))
        DesktopLocation = pointDisp

        'check if the current screen is working
        Dim isConnected As Boolean
        ' If no screen's working area touches the form, for example after a monitor is removed, it
        ' is moved to 0,0.
        For Each myScreen As Screen In Screen.AllScreens
            If Not isConnected Then
                isConnected = myScreen.WorkingArea.IntersectsWith(DesktopBounds)
            End If
        Next
        'no screen connected so set to 0, 0 position
        If Not isConnected Then
            Me.Left = 0
            Me.Top = 0
        End If
    End Sub

    Public Sub SaveFormLocation()
        'form location
        If Me.WindowState <> FormWindowState.Minimized Then
            ' A minimized form does not report its restored size and position, so nothing is saved
            ' then.
            SaveSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
                            "Location of Data Communication", "Height", CStr(Me.Height))
            SaveSetting(RS232Instanz.ProgramNameWhichUsesSerCom & " with " & RS232Instanz.DeviceName,
                        "Location of Data Communication", "Width", CStr(Me.Width))

            'the location parameters of the program must be saved with this method because 
            'the length often changes during the start of the program
            SaveSetting(RS232Instanz.ProgramNameWhichUsesSerCom,
                                    "Location of Data Communication", "DesktopLocationX", CStr(DesktopLocation.X))
            SaveSetting(RS232Instanz.ProgramNameWhichUsesSerCom,
                        "Location of Data Communication", "DesktopLocationY", CStr(DesktopLocation.Y))
        End If
    End Sub

    ''' <summary>
    ''' The instance is set before MyBase.Show so that Load already finds it.
    ''' </summary>
    Public Overloads Sub Show(instanceOfRS232 As RS232)
        RS232Instanz = instanceOfRS232
        MyBase.Show(instanceOfRS232)

        'Refresh the form
        Refresh()
    End Sub

    ''' <summary>
    ''' Only counters and max times are reset; the log text stays.
    ''' </summary>
    Public Sub ClearRS232Statistics()
        numberReading = 0
        LblNumberReading.Text = "0"

        numberSending = 0
        LblNumberSending.Text = "0"

        'clear the max values
        LblEchoTimeMax.Text = "0"
        LblHandshakeTimeMax.Text = "0"
    End Sub

    Private Sub StartStopButton_Click(sender As System.Object, e As System.EventArgs) Handles StartStopButton.Click
        ' Handlers and LogDataHandlerAdded change together. Stop clears the flag before removing
        ' the handlers, so updates already queued are dropped.
        If DisplayDataHasStopped Then
            'Enable Logging Start
            startResetLoggingDuration = True

            'Enable RS232 Data
            StartStopButton.Text = "Stop"
            StartStopButton.BackColor = System.Drawing.SystemColors.Control
            StartStopButton.Refresh()
            DisplayDataHasStopped = False

            'activate the events
            AddHandler RS232Instanz.SendingToCOM, AddressOf RS232Instanz_SendingToCOM
            AddHandler RS232Instanz.AnswerFromCOM, AddressOf RS232Instanz_AnswerFromCOM
            AddHandler RS232Instanz.RawDataFromCOM, AddressOf RS232Instanz_RawDataFromCOM

            'flag for Dispose
            LogDataHandlerAdded = True
        Else
            'Disable RS232 Data
            StartStopButton.Text = "Start"
            StartStopButton.BackColor = Drawing.Color.MediumSeaGreen
            StartStopButton.Refresh()
            DisplayDataHasStopped = True

            'flag for Dispose
            LogDataHandlerAdded = False

            'deactivate the events
            RemoveHandler RS232Instanz.SendingToCOM, AddressOf RS232Instanz_SendingToCOM
            RemoveHandler RS232Instanz.AnswerFromCOM, AddressOf RS232Instanz_AnswerFromCOM
            RemoveHandler RS232Instanz.RawDataFromCOM, AddressOf RS232Instanz_RawDataFromCOM
        End If
    End Sub

    Private Sub MenuHistoryDepth_Click(sender As Object, e As EventArgs) Handles MenuHistoryDepth.Click
        Dim historyDepthDialogWindow As New HistoryDepth
        ' The dialog returns the chosen depth. The depth is written to the registry here, then
        ' saved again through the instance to XML or the registry.
        RS232Instanz.HistoryDepthOfDataCommunication = historyDepthDialogWindow.ShowDialog(RS232Instanz.HistoryDepthOfDataCommunication)

        'save history depth to registry
        SaveSetting(RS232Instanz.ProgramNameWhichUsesSerCom,
                    RS232Instanz.DeviceName,
                    "HistoryDepthOfDataCommunication",
                    CStr(RS232Instanz.HistoryDepthOfDataCommunication))

        If MenuSaveSettingsAsXML.Checked Then
            'write the settings into a xml
            RS232Instanz.WriteRS232SettingsIntoXML()
        Else
            'Save history depth to registry
            RS232Instanz.WriteRS232SettingsIntoRegistry()
        End If

        'release the ressource
        historyDepthDialogWindow.Dispose()
    End Sub

    Private Sub MenuClearWindow_Click(sender As Object, e As EventArgs) Handles MenuClearWindow.Click
        ClearRS232Statistics()
    End Sub

    Private Sub MenuResetTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuResetTime.Click
        ClearRS232Statistics()
    End Sub

End Class
