' Stand-in for the outside SearchableControls library, which no package registry serves: a plain
' RichTextBox with no members of its own, since LogForm calls none.
Namespace Global.SearchableControls

    Public Class SearchableRichTextBox
        Inherits System.Windows.Forms.RichTextBox
    End Class

End Namespace
