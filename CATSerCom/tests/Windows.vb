Imports System.Reflection

''' <summary>
''' Drives the library's windows as a user does: menus, buttons and the modal dialogs they open.
''' </summary>
Friend Module Windows

    ''' <summary>
    ''' Lets the window handle what the port's thread queued for it.
    ''' </summary>
    Friend Sub Pump(Optional ByVal milliseconds As Integer = 200)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While watch.ElapsedMilliseconds < milliseconds
    End Sub

    Friend Function Menu(ByVal form As Form, ByVal ParamArray path() As String) As MenuItem
        Dim items As Menu.MenuItemCollection = form.Menu.MenuItems
        Dim item As MenuItem = Nothing
        For Each text As String In path
            item = items.Cast(Of MenuItem)().Single(Function(m) m.Text = text)
            items = item.MenuItems
        Next
        Return item
    End Function

    Friend Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' What went wrong while answering a dialog; the dialog is closed then. CheckAnswers throws it.
    ''' </summary>
    Private failure As Exception

    ''' <summary>
    ''' Answers the next dialog that opens, from inside its message loop.
    ''' </summary>
    Friend Sub WhenShown(ByVal isTheDialog As Func(Of Form, Boolean), ByVal answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso isTheDialog(f))
                                   If dialog IsNot Nothing Then
                                       timer.Stop()
                                       timer.Dispose()
                                       Try
                                           answer(dialog)
                                       Catch ex As Exception
                                           failure = ex
                                           dialog.Close()
                                       End Try
                                   End If
                               End Sub
        timer.Start()
    End Sub

    Friend Sub CheckAnswers()
        Dim seen As Exception = failure
        failure = Nothing
        If seen IsNot Nothing Then Throw New InvalidOperationException("Answering a dialog failed", seen)
    End Sub

    ''' <summary>
    ''' Answers the next message box with the button of that text, and hands its text to seen.
    ''' andThen runs once it is answered, so the answer to the dialog after it waits until then.
    ''' </summary>
    Friend Sub AnswerMessageBox(ByVal button As String, Optional ByVal seen As List(Of String) = Nothing, Optional ByVal andThen As Action = Nothing)
        WhenShown(AddressOf IsMessageBox,
                  Sub(box)
                      If seen IsNot Nothing Then seen.Add(MessageText(box))
                      Click(box, button)
                      If andThen IsNot Nothing Then andThen()
                  End Sub)
    End Sub

    ''' <summary>
    ''' Mono's message box, once it has placed its buttons.
    ''' </summary>
    Friend Function IsMessageBox(ByVal form As Form) As Boolean
        Return form.GetType().Name = "MessageBoxForm" AndAlso form.Controls.OfType(Of Button)().Any()
    End Function

    ''' <summary>
    ''' The text Mono's message box shows.
    ''' </summary>
    Friend Function MessageText(ByVal box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
    End Function

    ''' <summary>
    ''' Answers the next save file dialog by typing this file name and clicking Save.
    ''' </summary>
    Friend Sub AnswerSaveFileDialog(ByVal fileName As String)
        WhenShown(Function(f) f.Text = "Save As",
                  Sub(dialog) SaveAs(dialog, fileName))
    End Sub

    ''' <summary>
    ''' Types the file name into a save file dialog and clicks Save.
    ''' </summary>
    Friend Sub SaveAs(ByVal dialog As Form, ByVal fileName As String)
        dialog.Controls.OfType(Of ComboBox)().Single(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
        Click(dialog, "Save")
    End Sub

    Friend Sub Click(ByVal form As Control, ByVal buttonText As String)
        form.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = buttonText).PerformClick()
    End Sub

End Module
