' Lets the user view and edit four numeric counts kept under one INI section of the config file:
' they are read when the form loads, can be reset to fixed values, and are written back on save.
Namespace normeTix
Public Class frmSet

    Private Sub frmSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The fallback values (1000/1500/2000/1500) apply only when a key is missing, and they
        ' differ from the values btnDefault sets.
        num_Baidu.Text = IniFileInterop.IniFileNative.ReadIni("设置", "采集个数百度", "1000", AppSettings.BindingOptions.ConfigFilePath)
        num_Sogou.Text = IniFileInterop.IniFileNative.ReadIni("设置", "采集个数搜狗", "1500", AppSettings.BindingOptions.ConfigFilePath)
        num_360.Text = IniFileInterop.IniFileNative.ReadIni("设置", "采集个数360", "2000", AppSettings.BindingOptions.ConfigFilePath)
        num_Sm.Text = IniFileInterop.IniFileNative.ReadIni("设置", "采集个数神马", "1500", AppSettings.BindingOptions.ConfigFilePath)
    End Sub

    Private Sub btnDefault_Click(sender As Object, e As EventArgs) Handles btnDefault.Click
        ' This only changes the on-screen values, and nothing is stored until Save is clicked.
        num_Baidu.Text = "2000"
        num_Sogou.Text = "3000"
        num_360.Text = "3000"
        num_Sm.Text = "2000"
    End Sub


    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Each text is written as shown, with no numeric check, and the keys must match those read
        ' in Load or the saved values won't come back.
        IniFileInterop.IniFileNative.WriteIni("设置", "采集个数百度", num_Baidu.Text, AppSettings.BindingOptions.ConfigFilePath)
        IniFileInterop.IniFileNative.WriteIni("设置", "采集个数搜狗", num_Sogou.Text, AppSettings.BindingOptions.ConfigFilePath)
        IniFileInterop.IniFileNative.WriteIni("设置", "采集个数360", num_360.Text, AppSettings.BindingOptions.ConfigFilePath)
        IniFileInterop.IniFileNative.WriteIni("设置", "采集个数神马", num_Sm.Text, AppSettings.BindingOptions.ConfigFilePath)
        MsgBox("保存成功", MsgBoxStyle.OkOnly, "提示")
        Me.Close()
    End Sub
End Class
End Namespace
