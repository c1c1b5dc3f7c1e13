Namespace normeTix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetTask
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents _groupBoxFilter As System.Windows.Forms.GroupBox
    Friend WithEvents _deviceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbSearch As System.Windows.Forms.ComboBox
    Friend WithEvents _searchLabel As System.Windows.Forms.Label
    Friend WithEvents _taskLabel As System.Windows.Forms.Label
    Friend WithEvents _proComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents _groupBoxSchedule As System.Windows.Forms.GroupBox
    Friend WithEvents _fromCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents _toCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents _toTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _unitLabel As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents _clearButton As System.Windows.Forms.Button
    Friend WithEvents _deleteButton As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents _moveUpButton As System.Windows.Forms.Button
    Friend WithEvents _taskListView As System.Windows.Forms.ListView
    Friend WithEvents _columnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _columnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _columnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _columnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _cityCheckList As UserControlDLL.ComCheckBoxList
    Friend WithEvents _cityLabel As System.Windows.Forms.Label
    Friend WithEvents _priceBox As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents _addButton As System.Windows.Forms.Button
    Friend WithEvents _label11 As System.Windows.Forms.Label
    Friend WithEvents _numberBox As System.Windows.Forms.TextBox
    Friend WithEvents _label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents _kwTypeBox As System.Windows.Forms.ComboBox
    Friend WithEvents _columnHeader6 As System.Windows.Forms.ColumnHeader
End Class
End Namespace
