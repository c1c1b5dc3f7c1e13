' Stand-in for UserControlDLL's ComCheckBoxList (outside code that can't be had here):
' the checked drop-down list frmSetTask uses, a CheckedListBox with nothing added.
Namespace UserControlDLL
    Public Class ComCheckBoxList
        Inherits System.Windows.Forms.CheckedListBox
    End Class
End Namespace
