''' <summary>
''' A host's part and no more: reads the XML settings, opens the data communication window,
''' optionally opens the settings dialog, sends each command given on the command line and prints
''' what each answer means, then runs until the window is closed.
''' </summary>
Module Program

    <STAThread()>
    Sub Main(ByVal args() As String)
        Dim rs232 As New CAT.SerCom.RS232()
        rs232.InitializeOnlySettings("SerCom example", "Diff15", "Diff15", True)
        rs232.DataCommunicationShow()
        ' The example's main window: waits pump its messages, so a dialog repaints and STOP is heard.
        rs232.ExternalForm = rs232.RS232DataForm
        If args.Contains("--settings") Then
            rs232.SettingsShowDialog(rs232.DeviceName, rs232.DeviceNameShort, "SerCom example", False)
        End If
        For Each command As String In args.Where(Function(a) a <> "--settings")
            Console.WriteLine("> " & command)
            Try
                Dim answers() As String = rs232.SendCmdAndGetHS_All(command)
                If answers Is Nothing Then
                    Console.WriteLine(rs232.HandshakeInterpreter(Nothing))
                Else
                    For Each answer As String In answers
                        Console.WriteLine(rs232.HandshakeInterpreter(answer))
                    Next
                End If
            Catch ex As CAT.SerCom.RS232Exception
                Console.WriteLine(ex.Message)
            End Try
        Next
        Application.Run(rs232.RS232DataForm)
        rs232.Dispose()
    End Sub

End Module
