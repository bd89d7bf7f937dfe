Imports CAT.SerCom

Public Class DataCommunicationTests

    Private Const TwoDevices As String = "COM3,9600,1,Diff15;COM3,9600,2,Diff15"

    ''' <summary>
    ''' Each call gets a new program name unless one is given. Settings saved under a name therefore
    ''' reach only instances initialized with that same name, which the history-depth test relies
    ''' on.
    ''' </summary>
    Private Shared Function Connect(Optional ByVal program As String = Nothing) As RS232
        Dim rs232 As RS232 = Devices.Connect(TwoDevices, 3, 2)
        rs232.InitializeOnlySettings(If(program, Devices.NewProgramName()), "Diff15")
        Return rs232
    End Function

    Private Shared Function LogOf(ByVal window As RS232Data) As RichTextBox
        Return Find(Of RichTextBox)(window, "txtLog")
    End Function

    ''' <summary>
    ''' The counters and maximum times are labels whose text is a plain integer.
    ''' </summary>
    Private Shared Function Count(ByVal window As RS232Data, ByVal label As String) As Integer
        Return CInt(Find(Of Label)(window, label).Text)
    End Function

    <Fact>
    Public Sub TheWindowShowsTheTrafficInColourWithCountsAndMaxTimes()
        Using rs232 As RS232 = Connect()
            rs232.DataCommunicationShow()
            Dim window As RS232Data = rs232.RS232DataForm
            rs232.SendCmdAndGetHS_All("0,RTY,1")
            Pump()
            ' The user clicks into the text; what is sent next is still green.
            Dim log As RichTextBox = LogOf(window)
            log.Select(log.Text.IndexOf("Reading"), 0)
            rs232.DoReadChar = True
            ' In raw character mode, byte 65 is logged as "Sending: 65". The devices echo it
            ' straight back, and the log shows it as the character A.
            rs232.SendRawData(65)
            Pump()
            Assert.Contains("Date: ", log.Text)
            Assert.Contains("Sending: 0,RTY,1" & vbCrLf & "Reading: 0,RTY,1" & vbCrLf & "Reading: 1,RTY,OK,Diff15" & vbCrLf & "Reading: 2,RTY,OK,Diff15" & vbCrLf & "Sending: 65" & vbCrLf & "A", log.Text)
            For Each shown As KeyValuePair(Of String, Color) In {New KeyValuePair(Of String, Color)("Sending: 65", Color.Green), New KeyValuePair(Of String, Color)("Reading", Color.Red), New KeyValuePair(Of String, Color)(vbLf & "A", Color.Blue)}
                ' Each key is checked by the colour of its last character: green for sending, red
                ' for reading, and blue for the raw character A at the start of a line.
                log.Select(log.Text.IndexOf(shown.Key) + shown.Key.Length - 1, 1)
                Assert.Equal(shown.Value.ToArgb(), log.SelectionColor.ToArgb())
            Next
            ' The three readings are the echo and the two answers; the raw character is not
            ' counted. The two sendings are the command and the raw byte.
            Assert.Equal(3, Count(window, "LblNumberReading"))
            Assert.Equal(2, Count(window, "LblNumberSending"))
            ' The devices answer at once: milliseconds, not seconds.
            Assert.InRange(Count(window, "LblEchoTimeMax"), 0, 500)
            Assert.InRange(Count(window, "LblHandshakeTimeMax"), 0, 500)
        End Using
    End Sub

    <Fact>
    Public Sub TimeFormatsPrefixEachLineAndTheChoiceIsKept()
        Using rs232 As RS232 = Connect()
            rs232.DataCommunicationShow()
            Dim window As RS232Data = rs232.RS232DataForm
            ' Each click toggles its menu item, so these two clicks switch both formats on.
            Menu(window, "Options", "Time Formats", "Clock Time").PerformClick()
            Menu(window, "Options", "Time Formats", "Duration").PerformClick()
            Try
                rs232.SendCmdAndGetHS_All("1,RTY,1")
                Pump()
                ' The sending line is prefixed first by the clock time, then by the duration, with
                ' the step since the previous line in parentheses.
                Assert.Matches("Clock: \d\d\.\d\d\.\d{4} - \d\d:\d\d:\d\d\.\d{3} - Duration: 00:00:\d\d\.\d{3} \(\+\d+\.\d{3}\) - Sending: 1,RTY,1", LogOf(window).Text)
                rs232.DataCommunicationClose()
                rs232.DataCommunicationShow()
                ' The choice outlives the window, which is why the Finally clicks both items off
                ' again.
                Assert.True(Menu(rs232.RS232DataForm, "Options", "Time Formats", "Clock Time").Checked)
                Assert.True(Menu(rs232.RS232DataForm, "Options", "Time Formats", "Duration").Checked)
            Finally
                Menu(rs232.RS232DataForm, "Options", "Time Formats", "Clock Time").PerformClick()
                Menu(rs232.RS232DataForm, "Options", "Time Formats", "Duration").PerformClick()
            End Try
            rs232.SendCmdAndGetHS_All("1,RTY,1")
            Pump()
            ' With both formats off again, sending lines carry no prefix.
            Assert.StartsWith("Sending: 1,RTY,1", LogOf(rs232.RS232DataForm).Lines.Last(Function(l) l.Contains("Sending")))
        End Using
    End Sub

    <Fact>
    Public Sub StopClearResetInsertAndTheHistoryDepthEmptyTheWindowAsAsked()
        Using rs232 As RS232 = Connect()
            rs232.DataCommunicationShow()
            Dim window As RS232Data = rs232.RS232DataForm
            Dim log As RichTextBox = LogOf(window)
            Dim startStop As Button = Find(Of Button)(window, "StartStopButton")

            ' Stopping turns the button into Start, and nothing is logged until it is clicked
            ' again.
            startStop.PerformClick()
            Assert.Equal("Start", startStop.Text)
            rs232.SendCmdAndGetHS_All("1,RTY,1")
            Pump()
            Assert.Equal("", log.Text)
            startStop.PerformClick()
            Assert.Equal("Stop", startStop.Text)
            rs232.SendCmdAndGetHS_All("1,RTY,1")
            Pump()
            Assert.Contains("Sending: 1,RTY,1", log.Text)

            ' Without Reset Time after Clear, the header is still inserted after a clear.
            Menu(window, "Options", " Reset Time after Clear").PerformClick()
            Menu(window, "Edit", "Clear Window").PerformClick()
            Assert.Equal("", log.Text)
            ' Clearing the window zeroes the counters as well as emptying the log.
            Assert.Equal(0, Count(window, "LblNumberReading"))
            rs232.SendCmdAndGetHS_All("1,XYZ")
            Pump()
            Assert.StartsWith("************************", log.Text)
            ' With the automatic header switched off, the next line starts the log directly after
            ' a clear.
            Menu(window, "Options", "Auto Insert Date/Time header").PerformClick()
            rs232.DataCommunicationClear()
            Assert.Equal("", log.Text)
            rs232.SendCmdAndGetHS_All("1,XYZ")
            Pump()
            Assert.StartsWith("Sending: 1,XYZ", log.Text)

            Menu(window, "Edit", "Insert Date/Time").PerformClick()
            Pump(50)
            Assert.Contains("Date: " & Now.ToShortDateString(), log.Text)
            ' Reset Time zeroes the counters, so the history-depth count below starts afresh.
            Menu(window, "Edit", "Reset Time").PerformClick()
            Assert.Equal(0, Count(window, "LblNumberSending"))

            ' The inserted note does not count toward the history depth.
            rs232.DataCommunicationInsertString("host note" & vbCrLf)
            Assert.Contains("host note", log.Text)

            rs232.HistoryDepthOfDataCommunication = 5
            ' This command logs four lines: the sending line, the echo and two answers. The next
            ' command's sending line is the fifth.
            rs232.SendCmdAndGetHS_All("0,RTY,1")
            rs232.SendCmdAndGetHS_All("1,RTY,1")
            Pump()
            ' The sixth line since the reset, the echo, cleared the window: only the answer stands.
            Assert.Equal("Reading: 1,RTY,OK,Diff15" & vbCrLf, log.Text)
            Assert.Equal(1, Count(window, "LblNumberReading"))
            Assert.Equal(0, Count(window, "LblNumberSending"))
        End Using
    End Sub

    <Fact>
    Public Sub SizePlaceAndOptionsAreSavedOnClosingAndReadBack()
        Dim program As String = Devices.NewProgramName()
        ' The settings file sits beside the assembly. It is deleted in Finally so that no later
        ' run reads it.
        Dim xmlFile As String = RS232.GetAssemblyPath(New RS232XmlHelperClass()) & "RS232DataSettings.xml"
        Try
            Using rs232 As RS232 = Connect(program)
                Dim closings As Integer
                AddHandler rs232.DataCommunicationClosing, Sub(sender, e) closings += 1
                rs232.DataCommunicationShow()
                rs232.RS232DataForm.Height = 480
                ' The Close button raises DataCommunicationClosing once, and the height set before
                ' closing is restored on the next show.
                Find(Of Button)(rs232.RS232DataForm, "CloseButton").PerformClick()
                Assert.Equal(1, closings)
                rs232.DataCommunicationShow()
                Assert.Equal(480, rs232.RS232DataForm.Height)

                ' Saving as XML is switched on and Reset Time after Clear is switched off. Closing
                ' then writes both to the file, while the automatic header keeps its default of
                ' on.
                Menu(rs232.RS232DataForm, "Options", "Save Settings as XML").PerformClick()
                Menu(rs232.RS232DataForm, "Options", " Reset Time after Clear").PerformClick()
                rs232.DataCommunicationClose()
                Dim saved As LogFormXmlHelperClass = CType(CAT.XML.ObjectXMLSerializer.Load(New LogFormXmlHelperClass(), xmlFile), LogFormXmlHelperClass)
                Assert.False(saved.IsAutoResetTime)
                Assert.True(saved.IsAutoInsertDateTime)

                ' Reopening the window reads these options back from the file.
                rs232.DataCommunicationShow()
                Assert.True(Menu(rs232.RS232DataForm, "Options", "Save Settings as XML").Checked)
                Assert.False(Menu(rs232.RS232DataForm, "Options", " Reset Time after Clear").Checked)
                Assert.True(Menu(rs232.RS232DataForm, "Options", "Auto Insert Date/Time header").Checked)
            End Using
        Finally
            File.Delete(xmlFile)
        End Try
    End Sub

    <Fact>
    Public Sub TheHistoryDepthDialogSetsAndSavesTheDepth()
        Dim program As String = Devices.NewProgramName()
        Using rs232 As RS232 = Connect(program)
            rs232.DataCommunicationShow()
            Dim window As RS232Data = rs232.RS232DataForm
            Dim shownDepth As Decimal
            ' The dialog opens at the default depth of 2000. The handler sets it to 5 and confirms
            ' with OK.
            WhenShown(Function(f) f.Text = "History Depth", Sub(dialog)
                                                                Dim depth As NumericUpDown = Find(Of NumericUpDown)(dialog, "DepthNumericUpDown")
                                                                shownDepth = depth.Value
                                                                depth.Value = 5
                                                                Click(dialog, "OK")
                                                            End Sub)
            Menu(window, "Edit", "History Depth...").PerformClick()
            CheckAnswers()
            Assert.Equal(2000D, shownDepth)
            Assert.Equal(5, rs232.HistoryDepthOfDataCommunication)
            rs232.SendCmdAndGetHS_All("0,RTY,1")
            rs232.SendCmdAndGetHS_All("1,RTY,1")
            Pump()
            ' With depth 5, the same two commands as in the clearing test leave only the last
            ' answer counted.
            Assert.Equal(1, Count(window, "LblNumberReading"))

            ' Cancel discards the 99, so the depth stays at 5.
            WhenShown(Function(f) f.Text = "History Depth", Sub(dialog)
                                                                Find(Of NumericUpDown)(dialog, "DepthNumericUpDown").Value = 99
                                                                Click(dialog, "Cancel")
                                                            End Sub)
            Menu(window, "Edit", "History Depth...").PerformClick()
            CheckAnswers()
            Assert.Equal(5, rs232.HistoryDepthOfDataCommunication)
        End Using
        ' A fresh instance under the same program name reads back 5, which shows that confirming
        ' the dialog saved the depth.
        Using rs232 As New RS232()
            rs232.InitializeOnlySettings(program, "Diff15")
            Assert.Equal(5, rs232.HistoryDepthOfDataCommunication)
        End Using
    End Sub

End Class
