Imports CAT.SerCom

Public Class LoggingTests

    ''' <summary>
    ''' Opens the data-communication window on a configured Diff15, with settings under a fresh
    ''' program name. RS232DataForm then gives the window that the tests drive.
    ''' </summary>
    Private Shared Function OpenWindow() As RS232
        Dim rs232 As RS232 = Devices.Connect("COM3,9600,1,Diff15", 3)
        rs232.InitializeOnlySettings(Devices.NewProgramName(), "Diff15")
        rs232.DataCommunicationShow()
        Return rs232
    End Function

    ''' <summary>
    ''' Gives a log path in the temp folder that no other test shares, and the file does not exist
    ''' yet.
    ''' </summary>
    Private Shared Function NewLogFile() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".log")
    End Function

    <Fact>
    Public Sub LoggingWritesEachLineToTheChosenFileAndNewSwitchesFiles()
        Using rs232 As RS232 = OpenWindow()
            Dim window As RS232Data = rs232.RS232DataForm
            Dim firstFile As String = NewLogFile()
            ' The answer is queued before the menu click because the click returns only after the
            ' dialog it opens has been answered.
            AnswerSaveFileDialog(firstFile)
            Menu(window, "Options", "Log").PerformClick()
            CheckAnswers()
            Assert.True(window.IsLogging)
            ' Once logging starts, the window title ends with the log file's name.
            Assert.EndsWith(IO.Path.GetFileName(firstFile), window.Text)
            rs232.SendCmdAndGetHS_All("1,RTY,1")
            Pump()
            ' The log holds the sent command, its echo and the device's answer, each on its own
            ' CRLF-ended line.
            Assert.Contains("Sending: 1,RTY,1" & vbCrLf & "Reading: 1,RTY,1" & vbCrLf & "Reading: 1,RTY,OK,Diff15", File.ReadAllText(firstFile))

            ' The second file exists, and the user chooses to overwrite it.
            Dim secondFile As String = NewLogFile()
            File.WriteAllText(secondFile, "earlier" & Environment.NewLine)
            Dim questions As New List(Of String)()
            ' The answers are used in order. Yes stops logging. Inside Save As, No refuses to
            ' append, so the file is overwritten, and Yes continues logging into it.
            AnswerMessageBox("Yes", questions)
            WhenShown(Function(f) f.Text = "Save As", Sub(dialog)
                                                          AnswerMessageBox("No", questions, Sub() AnswerMessageBox("Yes", questions))
                                                          SaveAs(dialog, secondFile)
                                                      End Sub)
            Menu(window, "File", "New").PerformClick()
            CheckAnswers()
            Assert.Equal(New String() {"You have to stop logging first.Do you want to stop logging?", "Do you want to append the log to the log-file?", "Do you want to continue logging in the new file?"}, questions)
            Assert.True(window.IsLogging)
            rs232.SendCmdAndGetHS_All("1,XYZ")
            Pump()
            Assert.Contains("Reading: 1,XYZ,UC", File.ReadAllText(secondFile))
            ' The earlier text is gone because append was refused, and the first file receives
            ' nothing once logging has moved.
            Assert.DoesNotContain("earlier", File.ReadAllText(secondFile))
            Assert.DoesNotContain("XYZ", File.ReadAllText(firstFile))

            ' The toolbar's Log button switches logging off again.
            Dim toolBar As ToolBar = window.Controls.OfType(Of ToolBar)().Single()
            ' OnButtonClick is protected, so reflection raises the click of the third toolbar
            ' button the way a user click would.
            GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(toolBar, {New ToolBarButtonClickEventArgs(toolBar.Buttons(2))})
            Assert.False(window.IsLogging)
            rs232.SendCmdAndGetHS_All("1,RTY,1")
            Pump()
            ' Only the Sending line written before logging stopped is in the file.
            Assert.Single(File.ReadAllLines(secondFile).Where(Function(l) l.Contains("Sending")))
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsAppendsOrOverwritesAsTheUserAnswers()
        Using rs232 As RS232 = OpenWindow()
            Dim window As RS232Data = rs232.RS232DataForm
            Dim file As String = NewLogFile()
            IO.File.WriteAllText(file, "earlier" & Environment.NewLine)
            rs232.SendCmdAndGetHS_All("1,RTY,1")
            Pump()
            Dim messages As New List(Of String)()
            ' Yes appends to the existing file and keeps earlier as its first line, while No
            ' overwrites it. Each save then ends in a Log file saved! message, which is answered
            ' with OK.
            For Each answer As String In {"Yes", "No"}
                WhenShown(Function(f) f.Text = "Save As", Sub(dialog)
                                                              AnswerMessageBox(answer, messages, Sub() AnswerMessageBox("OK", messages))
                                                              SaveAs(dialog, file)
                                                          End Sub)
                Menu(window, "File", "Save As...").PerformClick()
                CheckAnswers()
                Dim saved As String() = IO.File.ReadAllLines(file)
                ' Comparing two Booleans checks both branches in one line: the first line is
                ' earlier exactly when the answer was Yes.
                Assert.Equal(answer = "Yes", saved(0) = "earlier")
                Assert.Contains("Reading: 1,RTY,OK,Diff15", saved)
            Next
            Assert.Equal(New String() {"Do you want to append the log to the log-file?", "Log file saved!", "Do you want to append the log to the log-file?", "Log file saved!"}, messages)
        End Using
    End Sub

    <Fact>
    Public Sub WithNoPrinterPrintingEndsInAMessage()
        Using rs232 As RS232 = OpenWindow()
            Dim window As RS232Data = rs232.RS232DataForm
            Dim messages As New List(Of String)()
            ' With no printer, Print ends in a message instead of a print dialog.
            AnswerMessageBox("OK", messages)
            Menu(window, "File", "Print").PerformClick()
            CheckAnswers()
            ' Mono opens the preview and says it has no printer; the preview is closed after that.
            Dim preview As PrintPreviewDialog = Nothing
            AnswerMessageBox("OK", messages,
                             Sub() WhenShown(Function(f) TypeOf f Is PrintPreviewDialog, Sub(dialog)
                                                                                             preview = CType(dialog, PrintPreviewDialog)
                                                                                             dialog.Close()
                                                                                         End Sub))
            Menu(window, "File", "Print preview").PerformClick()
            CheckAnswers()
            ' The preview had a document attached before it was closed.
            Assert.NotNull(preview.Document)
            AnswerMessageBox("OK", messages)
            Menu(window, "File", "Page setup").PerformClick()
            CheckAnswers()
            ' The Print message ends in an exclamation mark, and the preview and page-setup
            ' messages end in a full stop.
            Assert.Equal(New String() {"No printers are installed!", "No printers are installed.", "No printers are installed."}, messages)
        End Using
    End Sub

End Class
