Namespace normeTix
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ColumnHeaderTwenty As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTwentyOne As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTwentyTwo As System.Windows.Forms.ColumnHeader
    Friend WithEvents FirstTimer As System.Windows.Forms.Timer
    Friend WithEvents SecondTimer As System.Windows.Forms.Timer
    Friend WithEvents OpenWebBackTimer As System.Windows.Forms.Timer
    Friend WithEvents ColumnHeaderTwentyThree As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTwentyFour As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTwentyFive As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTwentySix As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTwentySeven As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTwentyEight As System.Windows.Forms.ColumnHeader
End Class
End Namespace
