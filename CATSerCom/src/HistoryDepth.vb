<System.Diagnostics.DebuggerDisplay("HistoryDepth")>
Friend Class HistoryDepth

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shows the dialog with the current depth and returns the depth the user chose, or the one
    ''' handed in when the dialog is cancelled.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal currentDepth As Integer) As Integer
        DepthNumericUpDown.Value = Math.Max(DepthNumericUpDown.Minimum, Math.Min(DepthNumericUpDown.Maximum, currentDepth))
        If MyBase.ShowDialog() = DialogResult.OK Then
            Return CInt(DepthNumericUpDown.Value)
        End If
        Return currentDepth
    End Function

End Class
