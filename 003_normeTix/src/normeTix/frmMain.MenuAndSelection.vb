' Handles the main form's menu, combo-box and column-click events. Changing the search combo saves
' the engine to the INI config file, reloads provinces, resizes the result columns for that engine
' and starts the count timer. The timer's first tick stops it and runs one rank check. Device and
' province changes are also saved to the INI file, and a province change refills the city combo.
' DownloadText fetches a URL as text and returns an empty string on any failure.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Net
Imports Newtonsoft
Imports OpenQA.Selenium
Imports OpenQA.Selenium.PhantomJS
Imports OpenQA.Selenium.Support.UI
Imports OpenQA.Selenium.Interactions
Imports System.Security.Cryptography


Namespace normeTix
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub cmbSearch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSearch.SelectedIndexChanged
        WriteIni(ResolveFromIndex(1164), ResolveFromIndex(2410), GetComboText(GetSearchComboBox(Me)), AppSettings.BindingOptions.ConfigFilePath)
        LoadProvinces()
        ' The tick handler disables this timer before running the check, so each engine change
        ' triggers one rank check rather than a repeating one.
        SetTimerEnabled(GetCountTimer(Me), True)
        ' This engine only gets device ResolveFromIndex(2442); cmbDevice_SelectedIndexChanged enforces the same
        ' pairing when the device is changed.
        If CompareStrings(GetComboText(GetSearchComboBox(Me)), ResolveFromIndex(2550), False) = 0 Then
            SetComboBoxText(GetDeviceComboBox(Me), ResolveFromIndex(2442))
        End If
        ' The check-back timer is stopped for every engine except the two named here; for those
        ' two it keeps whatever state it already had.
        If CompareStrings(GetComboText(GetSearchComboBox(Me)), ResolveFromIndex(2422), False) <> 0 And CompareStrings(GetComboText(GetSearchComboBox(Me)), ResolveFromIndex(2506), False) <> 0 Then
            SetTimerEnabled(GetCheckBackTimerObject(Me), False)
        End If
        Dim strSearch As String = GetComboText(GetSearchComboBox(Me))
        ' A width of 0 hides a column, so each branch chooses which columns the selected engine's
        ' results use. For the first two engines, columns 2–5 are 100 wide, columns 6–8 are hidden
        ' and columns 9–11 are 150, 200 and 300. An engine that matches no branch leaves the
        ' widths as they were.
        If CompareStrings(strSearch, ResolveFromIndex(2422), False) = 0 OrElse CompareStrings(strSearch, ResolveFromIndex(2526), False) = 0 Then
            SetColumnHeaderWidth(GetColumnHeader2(Me), 100)
            SetColumnHeaderWidth(GetColumnHeader3(Me), 100)
            SetColumnHeaderWidth(GetColumnHeader4(Me), 100)
            SetColumnHeaderWidth(GetColumnHeader5(Me), 100)
            SetColumnHeaderWidth(GetColumnHeader6(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader7(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader8(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader9(Me), 150)
            SetColumnHeaderWidth(GetColumnHeader10(Me), 200)
            SetColumnHeaderWidth(GetColumnHeader11(Me), 300)
        ElseIf CompareStrings(strSearch, ResolveFromIndex(2506), False) = 0 Then
            SetColumnHeaderWidth(GetColumnHeader2(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader3(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader4(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader5(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader6(Me), 100)
            SetColumnHeaderWidth(GetColumnHeader7(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader8(Me), 150)
            SetColumnHeaderWidth(GetColumnHeader9(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader10(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader11(Me), 0)
        ElseIf CompareStrings(strSearch, ResolveFromIndex(2550), False) = 0 Then
            SetColumnHeaderWidth(GetColumnHeader2(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader3(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader4(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader5(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader6(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader7(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader8(Me), 150)
            SetColumnHeaderWidth(GetColumnHeader9(Me), 150)
            SetColumnHeaderWidth(GetColumnHeader10(Me), 0)
            SetColumnHeaderWidth(GetColumnHeader11(Me), 0)
            ' The read's default value is the same string it is compared with, so a missing key
            ' counts as a match and also detaches the page.
            If CompareStrings(ReadIni(ResolveFromIndex(1164), ResolveFromIndex(34138), ResolveFromIndex(1180), AppSettings.BindingOptions.ConfigFilePath), ResolveFromIndex(1180), False) = 0 Then
                SetParentControl(GetBaiduBackPage(Me), Nothing)
            End If
        End If
    End Sub

    Private Sub tmrCount_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCount.Tick
        ' Disabling the timer first means a long RunRankCheck cannot be re-entered by another tick
        ' while it runs.
        SetTimerEnabled(GetCountTimer(Me), False)
        RunRankCheck()
    End Sub

    Private Function DownloadText(ByVal url As String, Optional ByVal encodingType As Byte = 1) As String
        ' Pending UI messages are handled before the blocking download, so the form stays
        ' responsive up to the request.
        ProcessEvents()

        Try
            Using Client As New WebClient()

                ' encodingType 1, the default, decodes with the default encoding; 2 decodes as
                ' UTF-8.
                Select Case encodingType
                    Case 1
                        Using reader As New StreamReader(CType(OpenReadUrl(Client, url), Stream), GetDefaultEncoding())
                            Dim sc As String = ReadStreamToEnd(reader)
                            DownloadText = sc
                        End Using
                    Case 2
                        Using utf8Reader As New StreamReader(CType(OpenReadUrl(Client, url), Stream), GetUtf8Encoding())
                            Dim utf8Text As String = ReadStreamToEnd(utf8Reader)
                            DownloadText = utf8Text
                        End Using
                End Select
            End Using

        Catch ex As Exception
            ' Network and decoding errors are swallowed, so callers test for an empty result
            ' instead of catching exceptions.
            DownloadText = ""
        End Try
    End Function

    Private Sub mnuInterval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInterval.Click
        ShowControl(GetFrmSet(GetForms()))
    End Sub

    Private Sub cmbDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        ' The device is checked only when the engine is the one that
        ' cmbSearch_SelectedIndexChanged pairs with a fixed device. If the other device is chosen,
        ' the user is warned and the combo is set back.
        If CompareStrings(GetComboText(GetSearchComboBox(Me)), ResolveFromIndex(2550), False) = 0 Then
            If CompareStrings(GetComboText(GetDeviceComboBox(Me)), ResolveFromIndex(34288), False) = 0 Then
                ShowMessage(ResolveFromIndex(43546), MsgBoxStyle.OkOnly, ResolveFromIndex(500))
                SetComboBoxText(GetDeviceComboBox(Me), ResolveFromIndex(2442))
            End If
        End If
        ' This write comes after the correction above, so the INI file keeps the corrected device
        ' rather than the rejected one.
        WriteIni(ResolveFromIndex(1164), ResolveFromIndex(2430), GetComboText(GetDeviceComboBox(Me)), AppSettings.BindingOptions.ConfigFilePath)
    End Sub

    Private Sub mnuPromo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPromo.Click
        ShowControl(GetFrmSetUserPw(GetForms()))
    End Sub

    ''' <summary>
    ''' This button opens the same form as the promo menu item.
    ''' </summary>
    Private Sub btnSetUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetUser.Click
        ShowControl(GetFrmSetUserPw(GetForms()))
    End Sub

    Private Sub ShowLogin(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLogin.Click
        ShowControl(GetLoginForm(GetForms()))
    End Sub

    Private Sub SaveProvince(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPro.SelectedIndexChanged
        WriteIni(ResolveFromIndex(1164), ResolveFromIndex(2454), GetComboText(GetProComboBox(Me)), AppSettings.BindingOptions.ConfigFilePath)
        ' The city list follows the province, from the same lists as the task editor's.
        Dim cities As String = frmSetTask.GetCityList(GetComboText(GetSearchComboBox(Me)), GetComboText(GetProComboBox(Me)))
        GetCityComboBox(Me).Items.Clear()
        ' If the city list is empty, the combo is left with no items. Otherwise the list is split
        ' on the separator into one item per city.
        If cities <> "" Then GetCityComboBox(Me).Items.AddRange(Split(cities, ResolveFromIndex(4626)))
    End Sub

    ' A second click on the same column reverses the order; the list's Tag keeps the sorted column.
    Private Sub SortResultList(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles rankList.ColumnClick, chuangyiList.ColumnClick, rankCountList.ColumnClick
        ' Three lists share this handler, so sender decides which list is sorted.
        Dim lv As ListView = CType(sender, ListView)
        Dim last As ColumnSort = TryCast(lv.ListViewItemSorter, ColumnSort)
        Dim sorter As New ColumnSort(e.Column)
        ' The order is descending only when the previous sorter was ascending on this same column.
        ' Example: the first click on column 2 has no previous sorter and sorts ascending. A
        ' second click on column 2 sorts descending. A third click sorts ascending again. A click
        ' on column 3 after any of these sorts ascending, because Tag no longer matches.
        sorter.bAscending = Not (last IsNot Nothing AndAlso last.bAscending AndAlso Equals(lv.Tag, e.Column))
        lv.Tag = e.Column
        ' Assigning a sorter to a WinForms ListView sorts the items immediately, so no separate
        ' Sort call is needed.
        lv.ListViewItemSorter = sorter
    End Sub
End Class
End Namespace
