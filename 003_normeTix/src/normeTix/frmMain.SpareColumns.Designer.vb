Namespace normeTix
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ColumnHeaderOne As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTwo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderThree As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFour As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFive As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderSix As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderSeven As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderEight As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderNine As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTen As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderEleven As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTwelve As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFifteen As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderSixteen As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderSeventeen As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderEighteen As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderThirteen As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFourteen As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderNineteen As System.Windows.Forms.ColumnHeader
End Class
End Namespace
