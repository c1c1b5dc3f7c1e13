Namespace normeTix
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ColumnHeader01 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader02 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader03 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader04 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader05 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RankHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RankHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader06 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader07 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader08 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader09 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RankHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RankHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RankHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RankHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RankHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RankHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RankHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents SearchTimer As System.Windows.Forms.Timer
    Friend WithEvents ClockTimer As System.Windows.Forms.Timer
    Friend WithEvents CheckBackTimer As System.Windows.Forms.Timer
End Class
End Namespace
