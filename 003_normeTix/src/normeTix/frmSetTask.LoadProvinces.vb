' LoadProvinces rebuilds the item list of the GetCmbPro combo from the current text of the
' GetCmbSearch combo, reaching every control through accessor helpers that take the form itself.
' It first empties that combo. It then unchecks every entry of the GetCmbCity checked list,
' detaches that list's data source and clears its items. Next it enables both controls, and
' finally a Select Case appends one fixed, ordered set of resource strings for each of four
' recognised search texts. The method takes no arguments and returns nothing, so all of its input
' and output is the state of those three controls.
Namespace normeTix
Partial Public Class frmSetTask
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Can be called repeatedly: every call starts by wiping both lists, so entries from an earlier
    ''' search type never survive into the new one.
    ''' </summary>
    Private Sub LoadProvinces()
        '清空省份
        ClearComboItems(GetComboItems(GetCmbPro(Me)))

        '取消已选城市
        Dim hasCity As Boolean = GetListBoxItemCount(GetCheckListItems(GetCmbCity(Me))) > 0
        ' With an empty list the loop is skipped; with three items the loop below visits indexes
        ' 0, 1 and 2 and sets each one to unchecked.
        If hasCity Then
            ' Visual Basic evaluates the upper bound once, when the loop starts, so the count read
            ' here fixes how many indexes are visited.
            For index As Integer = 0 To GetListBoxItemCount(GetCheckListItems(GetCmbCity(Me))) - 1
                ' This runs once per item, before that item is unchecked, so whatever it processes
                ' is interleaved with the unchecking rather than left until after the whole list
                ' is cleared.
                ProcessPendingEvents()
                SetCheckListItemSelected(GetCmbCity(Me), index, False)
            Next
        End If

        ' The binding is dropped before the items are cleared. A WinForms list control that is
        ' still bound to a data source refuses direct changes to its Items collection, so
        ' reversing these two steps would break the clear.
        SetCheckListDataSource(GetCmbCity(Me), Nothing)
        ClearListBoxItems(GetCheckListItems(GetCmbCity(Me)))

        ' Both controls are enabled on every call, whether or not the search text matches any
        ' branch below.
        SetControlEnabled(GetCmbPro(Me), True)
        SetControlEnabled(GetCmbCity(Me), True)

        ' The text is read once and compared with each Case using =. A match therefore needs the
        ' resource string exactly as the project's Option Compare setting judges equality.
        Dim searchText As String = GetComboText(GetCmbSearch(Me))

        '按搜索类型填充省份
        Select Case searchText
            ' First branch, 37 entries. It is the only branch that adds resource 43176, placed
            ' ahead of the shared 2462, and the only one that ends with 43212 and 43220 after the
            ' 32812, 32820, 32828 group.
            Case GetResourceString(2422)
                ' Each AddComboItem call fetches the item collection again and appends one
                ' resource string, so entries appear in the order the calls are written.
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43176))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(2462))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43188))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29560))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29668))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29634))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29626))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29602))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29576))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43196))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29610))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29716))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29528))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29512))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29618))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29660))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29568))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29586))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29594))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29504))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29520))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29552))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43204))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29684))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29536))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29708))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29692))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29676))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29544))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29652))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29644))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29700))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32812))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32820))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32828))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43212))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43220))

            ' Second branch, 32 entries, starting directly with 2462. It is the only branch
            ' without 32812, 32820 and 32828, and its single trailing entry is 32788, which no
            ' other branch adds.
            Case GetResourceString(2506)
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(2462))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43188))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29560))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29634))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29668))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29576))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29602))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29626))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43196))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29512))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29528))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29610))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29618))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29660))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29716))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29568))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29586))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29594))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29504))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29552))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29520))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43204))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29536))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29684))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29692))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29708))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29544))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29644))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29652))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29676))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29700))
                ' Last entry of the second branch. Because it ends here, this search type yields
                ' the shortest list of the four.
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32788))

            ' Third branch, 34 entries. It moves 43196, 43188 and 43204 up to sit right after
            ' 2462, and then lists the same middle entries and 32812, 32820, 32828 tail as the
            ' first branch, without 43176, 43212 or 43220.
            Case GetResourceString(2526)
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(2462))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43196))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43188))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43204))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29560))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29668))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29634))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29626))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29602))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29576))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29610))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29716))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29528))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29512))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29618))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29660))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29568))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29586))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29594))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29504))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29552))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29520))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29684))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29536))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29708))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29692))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29676))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29544))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29644))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29652))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29700))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32812))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32820))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32828))

            ' Fourth branch, 35 entries. After 2462, 43196 and 43188, it lists the 29504 to 29716
            ' range in ascending numeric order, unlike the other branches.
            Case GetResourceString(2550)
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(2462))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43196))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43188))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29504))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29512))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29520))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29528))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29536))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29544))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29552))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29560))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29568))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29576))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29586))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29594))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29602))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29610))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29618))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29626))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29634))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29644))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29652))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29660))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29668))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29676))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29684))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29692))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29700))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29708))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(29716))
                ' This branch places 43204 after the numeric run rather than near the top as the
                ' third branch does.
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(43204))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32812))
                ' Here 32828 comes before 32820, the reverse of their order in the first and third
                ' branches, so the combo shows these two entries swapped for this search type.
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32828))
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(32820))
                ' Resource 33686 is added only by this branch. There is no Case Else, so any
                ' search text matching none of the four Case values leaves the GetCmbPro combo
                ' empty, though still enabled, and the GetCmbCity list cleared.
                AddComboItem(GetComboItems(GetCmbPro(Me)), GetResourceString(33686))

        End Select

    End Sub

End Class
End Namespace
