' Builds a ranking table from the items in the form's alternate list, with one row per key that
' FindRankIndex derives from each item and the chosen search type. Clicking btnCount passes the
' search combo box text to GenerateRankingReport. That method clears the rank list, then walks the
' source items, creating rows as needed and updating their counts and their separator-joined text
' lists. Two later passes over the finished rows depend on that order: the first lists unmatched
' keywords and totals the count columns, and the second turns those totals into percentage shares.
Namespace normeTix
Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' The combo box text is passed through unchanged, so it must equal one of the strings tested
    ''' in the Select Case. Any other value leaves the rank list empty, and the later passes then
    ''' run zero times.
    ''' </summary>
    Private Sub btnCount_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCount.Click
        GenerateRankingReport(GetSearchComboBox(Me).Text)
    End Sub

    ''' <summary>
    ''' Everything the method produces lives in the rank list's subitem texts, so counts are read
    ''' back, changed and written again as text. For each row, subitem 2 counts the source items
    ''' whose subitem 4 equals ResolveFromIndex(1530), and subitem 6 collects their texts. Subitem 4
    ''' counts every source item, and subitem 7 collects the other items' texts. Subitem 8 lists the
    ''' missing keywords, and subitems 3 and 5 hold the shares.
    ''' </summary>
    Private Sub GenerateRankingReport(ByVal searchType As String)
        ' Both totals start at the Integer default of zero and are filled only by the keyword pass
        ' below. The share pass after it therefore must run second.
        Dim sumColumn2 As Integer
        Dim sumColumn4 As Integer

        ' After each add, the code finds the new row by taking the item count minus one. With
        ' sorting off, new items stay at the end, so that index is the row just added.
        SetSorting(GetRankCount(Me), SortOrder.None)
        ' Clearing happens before the empty check, so a run with no source items still leaves the
        ' rank list empty instead of showing stale rows.
        ClearListItems(GetListItems(GetRankCount(Me)))
        ' With zero source items, the method sets the status label and stops. In that case no
        ' totals are computed and no division is reached.
        If GetListItemCount(GetListItems(GetAltList(Me))) = 0 Then
            SetItemText(GetStatusLabel(Me), ResolveFromIndex(40510))
            Return
        End If

        ' The three branches run the same per-item steps and differ only in the lookup key. The
        ' first and third branches key on source subitems 2 and 6, and the second keys on subitems
        ' 1 and 6. A searchType that matches no case skips straight to the passes below, which
        ' find no rows.
        Select Case searchType
            Case ResolveFromIndex(2422), ResolveFromIndex(2494)
                For i As Integer = 0 To GetListItemCount(GetListItems(GetAltList(Me))) - 1
                    ProcessEvents()
                    Dim sourceItem As ListViewItem = DirectCast(GetListItemAt(GetListItems(GetAltList(Me)), i), ListViewItem)
                    ' FindRankIndex receives the same key fields and searchType that are passed to
                    ' GetRankTitle for a new row, and a result of -1 means no row exists yet. Rows
                    ' found this way must stay consistent with the ones created below, or
                    ' duplicate rows appear for one key.
                    Dim rowIndex As Integer = FindRankIndex(GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 2)), GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 6)), searchType)
                    Dim rankRow As Object
                    ' A new row's text comes from source subitem 1, even though this branch looks
                    ' rows up by subitem 2. The row is then given eight values through late-bound
                    ' calls: a title from GetRankTitle, four copies of ResolveFromIndex(1180), and
                    ' three empty strings. The code below reads subitems 2, 4, 6, 7 and 8 of every
                    ' row, so these calls must leave each new row with that many columns.
                    If rowIndex = -1 Then
                        AddListItem(GetListItems(GetRankCount(Me)), GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 1)))
                        rowIndex = GetListItemCount(GetListItems(GetRankCount(Me))) - 1
                        rankRow = GetListItemAt(GetListItems(GetRankCount(Me)), rowIndex)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {GetRankTitle(GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 2)), GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 6)), searchType)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {""}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {""}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {""}, Nothing, Nothing, Nothing, True)
                    End If
                    ' The row is fetched again here because rankRow is only assigned inside the If
                    ' above. When FindRankIndex returned an existing index, this is the first time
                    ' rankRow is set.
                    rankRow = GetListItemAt(GetListItems(GetRankCount(Me)), rowIndex)
                    ' Only source items whose subitem 4 equals ResolveFromIndex(1530) raise
                    ' subitem 2 and land in subitem 6. All other items go to the subitem 7 path.
                    If CompareStrings(GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 4)), ResolveFromIndex(1530), False) = 0 Then
                        ' The count is ToIntValue of the current subitem 2 text plus one, so the
                        ' starting text written when the row was created must convert to a number.
                        LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {2}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ToIntValue(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {2}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)) + 1}, Nothing, Nothing, False, True)
                        ' The first entry is written bare, and later ones are prefixed by the
                        ' separator ResolveFromIndex(4672). For example, texts X then Y give X,
                        ' separator, Y. Because the list never begins or ends with a separator,
                        ' the position tests below work.
                        If IsEqual(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), "", False) Then
                            LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {GetItemText(sourceItem)}, Nothing, Nothing, False, True)
                        Else
                            LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ConcatObjects(ConcatObjects(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), ResolveFromIndex(4672)), GetItemText(sourceItem))}, Nothing, Nothing, False, True)
                        End If
                    Else
                        ' This adds the item to subitem 7 only if its text is not already in
                        ' subitem 6. Four tests check for it: the whole list equals the text; the
                        ' text appears between two separators; the text followed by a separator
                        ' starts at position 1; or the list ends with a separator followed by the
                        ' text. For example, if subitem 6 holds X, separator, Y, then X is found
                        ' by the start test and Y by the end test. A plain substring match would
                        ' wrongly treat part of a longer entry as present.
                        If ToBoolValue(NotValue(OrValues(OrValues(OrValues(
                                CompareValues(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), GetItemText(sourceItem), False),
                                FindSubstringIndex(ToText(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)), ConcatThreeStrings(ResolveFromIndex(4672), GetItemText(sourceItem), ResolveFromIndex(4672)), CompareMethod.Binary) > 0),
                                FindSubstringIndex(ToText(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)), ConcatStrings(GetItemText(sourceItem), ResolveFromIndex(4672)), CompareMethod.Binary) = 1),
                                CompareStrings(GetRightText(ToText(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)), GetLength(ConcatStrings(ResolveFromIndex(4672), GetItemText(sourceItem)))), ConcatStrings(ResolveFromIndex(4672), GetItemText(sourceItem)), False) = 0))) Then
                            ' Subitem 7 is built the same way as subitem 6: the first text is
                            ' bare, and later ones are joined with ResolveFromIndex(4672).
                            If IsEqual(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), "", False) Then
                                LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {GetItemText(sourceItem)}, Nothing, Nothing, False, True)
                            Else
                                LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ConcatObjects(ConcatObjects(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), ResolveFromIndex(4672)), GetItemText(sourceItem))}, Nothing, Nothing, False, True)
                            End If
                        End If
                    End If
                    ' Every source item, in either path, adds one to its row's subitem 4. So each
                    ' row's subitem 4 rises by that row's number of source items, while subitem 2
                    ' rises only for the matching subset.
                    LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {4}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ToIntValue(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {4}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)) + 1}, Nothing, Nothing, False, True)
                Next

            Case ResolveFromIndex(2506), ResolveFromIndex(2514)
                For i As Integer = 0 To GetListItemCount(GetListItems(GetAltList(Me))) - 1
                    ProcessEvents()
                    Dim sourceItem As ListViewItem = DirectCast(GetListItemAt(GetListItems(GetAltList(Me)), i), ListViewItem)
                    ' This branch uses source subitem 1 both as the lookup key and as the new
                    ' row's text. The lookup, the title and the row text therefore all come from
                    ' the same field.
                    Dim rowIndex As Integer = FindRankIndex(GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 1)), GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 6)), searchType)
                    Dim rankRow As Object
                    If rowIndex = -1 Then
                        AddListItem(GetListItems(GetRankCount(Me)), GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 1)))
                        rowIndex = GetListItemCount(GetListItems(GetRankCount(Me))) - 1
                        rankRow = GetListItemAt(GetListItems(GetRankCount(Me)), rowIndex)
                        ' The title uses the same subitem 1 and 6 pair as the lookup above, so a
                        ' row created here is the one FindRankIndex returns for the next item with
                        ' the same key.
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {GetRankTitle(GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 1)), GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 6)), searchType)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {""}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {""}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {""}, Nothing, Nothing, Nothing, True)
                    End If
                    rankRow = GetListItemAt(GetListItems(GetRankCount(Me)), rowIndex)
                    If CompareStrings(GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 4)), ResolveFromIndex(1530), False) = 0 Then
                        LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {2}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ToIntValue(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {2}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)) + 1}, Nothing, Nothing, False, True)
                        If IsEqual(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), "", False) Then
                            LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {GetItemText(sourceItem)}, Nothing, Nothing, False, True)
                        Else
                            LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ConcatObjects(ConcatObjects(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), ResolveFromIndex(4672)), GetItemText(sourceItem))}, Nothing, Nothing, False, True)
                        End If
                    Else
                        If ToBoolValue(NotValue(OrValues(OrValues(OrValues(
                                CompareValues(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), GetItemText(sourceItem), False),
                                FindSubstringIndex(ToText(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)), ConcatThreeStrings(ResolveFromIndex(4672), GetItemText(sourceItem), ResolveFromIndex(4672)), CompareMethod.Binary) > 0),
                                FindSubstringIndex(ToText(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)), ConcatStrings(GetItemText(sourceItem), ResolveFromIndex(4672)), CompareMethod.Binary) = 1),
                                CompareStrings(GetRightText(ToText(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)), GetLength(ConcatStrings(ResolveFromIndex(4672), GetItemText(sourceItem)))), ConcatStrings(ResolveFromIndex(4672), GetItemText(sourceItem)), False) = 0))) Then
                            If IsEqual(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), "", False) Then
                                LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {GetItemText(sourceItem)}, Nothing, Nothing, False, True)
                            Else
                                LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ConcatObjects(ConcatObjects(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), ResolveFromIndex(4672)), GetItemText(sourceItem))}, Nothing, Nothing, False, True)
                            End If
                        End If
                    End If
                    LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {4}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ToIntValue(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {4}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)) + 1}, Nothing, Nothing, False, True)
                Next

            Case ResolveFromIndex(2526), ResolveFromIndex(2536), ResolveFromIndex(2550)
                For i As Integer = 0 To GetListItemCount(GetListItems(GetAltList(Me))) - 1
                    ProcessEvents()
                    Dim sourceItem As ListViewItem = DirectCast(GetListItemAt(GetListItems(GetAltList(Me)), i), ListViewItem)
                    ' This branch keys on subitems 2 and 6, as the first branch does. Its per-item
                    ' steps are the same.
                    Dim rowIndex As Integer = FindRankIndex(GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 2)), GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 6)), searchType)
                    Dim rankRow As Object
                    If rowIndex = -1 Then
                        AddListItem(GetListItems(GetRankCount(Me)), GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 1)))
                        rowIndex = GetListItemCount(GetListItems(GetRankCount(Me))) - 1
                        rankRow = GetListItemAt(GetListItems(GetRankCount(Me)), rowIndex)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {GetRankTitle(GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 2)), GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 6)), searchType)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {ResolveFromIndex(1180)}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {""}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {""}, Nothing, Nothing, Nothing, True)
                        LateCallMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35690), New Object() {""}, Nothing, Nothing, Nothing, True)
                    End If
                    rankRow = GetListItemAt(GetListItems(GetRankCount(Me)), rowIndex)
                    If CompareStrings(GetSubItemText(GetSubItemAt(GetSubItems(sourceItem), 4)), ResolveFromIndex(1530), False) = 0 Then
                        LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {2}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ToIntValue(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {2}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)) + 1}, Nothing, Nothing, False, True)
                        If IsEqual(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), "", False) Then
                            LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {GetItemText(sourceItem)}, Nothing, Nothing, False, True)
                        Else
                            LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ConcatObjects(ConcatObjects(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), ResolveFromIndex(4672)), GetItemText(sourceItem))}, Nothing, Nothing, False, True)
                        End If
                    Else
                        If ToBoolValue(NotValue(OrValues(OrValues(OrValues(
                                CompareValues(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), GetItemText(sourceItem), False),
                                FindSubstringIndex(ToText(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)), ConcatThreeStrings(ResolveFromIndex(4672), GetItemText(sourceItem), ResolveFromIndex(4672)), CompareMethod.Binary) > 0),
                                FindSubstringIndex(ToText(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)), ConcatStrings(GetItemText(sourceItem), ResolveFromIndex(4672)), CompareMethod.Binary) = 1),
                                CompareStrings(GetRightText(ToText(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {6}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)), GetLength(ConcatStrings(ResolveFromIndex(4672), GetItemText(sourceItem)))), ConcatStrings(ResolveFromIndex(4672), GetItemText(sourceItem)), False) = 0))) Then
                            If IsEqual(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), "", False) Then
                                LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {GetItemText(sourceItem)}, Nothing, Nothing, False, True)
                            Else
                                LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ConcatObjects(ConcatObjects(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {7}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing), ResolveFromIndex(4672)), GetItemText(sourceItem))}, Nothing, Nothing, False, True)
                            End If
                        End If
                    End If
                    LateSetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {4}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {ToIntValue(LateGetMember(LateGetMember(rankRow, Nothing, ResolveFromIndex(35670), New Object() {4}, Nothing, Nothing, Nothing), Nothing, ResolveFromIndex(35700), New Object() {}, Nothing, Nothing, Nothing)) + 1}, Nothing, Nothing, False, True)
                Next
        End Select

        ' This pass runs once per finished row. It totals subitems 2 and 4 into the sums that the
        ' share pass divides by, and it fills subitem 8.
        For i As Integer = 0 To GetListItemCount(GetListItems(GetRankCount(Me))) - 1
            ProcessEvents()
            ' ParseInt reads back the text counts written by the loops above. The sums therefore
            ' reflect the rows as they stand after every source item has been counted.
            sumColumn2 += ParseInt(GetSubItemText(GetSubItemAt(GetSubItems(GetListItemAt(GetListItems(GetRankCount(Me)), i)), 2)))
            sumColumn4 += ParseInt(GetSubItemText(GetSubItemAt(GetSubItems(GetListItemAt(GetListItems(GetRankCount(Me)), i)), 4)))
            Dim rankItem As ListViewItem = DirectCast(GetListItemAt(GetListItems(GetRankCount(Me)), i), ListViewItem)
            ' The row's words are subitems 6 and 7 joined by the separator and split on it again.
            ' If both are empty, the result is two empty strings, which no non-blank keyword can
            ' match.
            Dim rankedWords As String() = DirectCast(SplitText(ConcatThreeStrings(GetSubItemText(GetSubItemAt(GetSubItems(rankItem), 6)), ResolveFromIndex(4672), GetSubItemText(GetSubItemAt(GetSubItems(rankItem), 7))), ResolveFromIndex(4672), -1, CompareMethod.Binary), String())
            ' The keyword box lines are read again for every row. Each row is checked against the
            ' full keyword list, and a keyword that appears on two lines is checked twice.
            Dim keywordLines As String() = DirectCast(GetLines(GetKwTextBox(Me)), String())
            For k As Integer = 0 To keywordLines.Length - 1
                ProcessEvents()
                Dim found As Boolean = False
                ' Blank or whitespace-only lines are skipped. Keywords and words are both trimmed
                ' before comparing, so surrounding spaces never block a match.
                If CompareStrings(TrimText(keywordLines(k)), "", False) <> 0 Then
                    For m As Integer = 0 To rankedWords.Length - 1
                        ProcessEvents()
                        ' The search stops at the first equal word, since a single match is enough
                        ' to keep the keyword out of subitem 8.
                        If CompareStrings(TrimText(keywordLines(k)), TrimText(rankedWords(m)), False) = 0 Then
                            found = True
                            Exit For
                        End If
                    Next
                End If
                ' A keyword goes into subitem 8 only if it is non-blank and equals none of the
                ' row's words. A keyword listed on two lines is added twice.
                If CompareStrings(TrimText(keywordLines(k)), "", False) <> 0 And Not found Then
                    ' Subitem 8 uses the same join rule as subitems 6 and 7: the first keyword is
                    ' written bare, and later ones follow the separator.
                    If CompareStrings(GetSubItemText(GetSubItemAt(GetSubItems(rankItem), 8)), "", False) = 0 Then
                        SetSubItemText(GetSubItemAt(GetSubItems(rankItem), 8), TrimText(keywordLines(k)))
                    Else
                        SetSubItemText(GetSubItemAt(GetSubItems(rankItem), 8), ConcatThreeStrings(GetSubItemText(GetSubItemAt(GetSubItems(rankItem), 8)), ResolveFromIndex(4672), TrimText(keywordLines(k))))
                    End If
                End If
            Next
        Next

        ' Each share is the row's count divided by the column total, times 100, rounded to 2
        ' places, with ResolveFromIndex(40554) appended. For example, with matched counts of 1 and
        ' 2, the total is 3 and the shares are 33.33 and 66.67. If no source item matched,
        ' sumColumn2 is 0 and every count is 0, so dividing by 1 makes every share in subitem 3
        ' zero.
        For i As Integer = 0 To GetListItemCount(GetListItems(GetRankCount(Me))) - 1
            ProcessEvents()
            Dim rankItem As ListViewItem = DirectCast(GetListItemAt(GetListItems(GetRankCount(Me)), i), ListViewItem)
            SetSubItemText(GetSubItemAt(GetSubItems(rankItem), 3), ConcatStrings(DoubleToString(RoundValue(ParseInt(GetSubItemText(GetSubItemAt(GetSubItems(rankItem), 2))) / Math.Max(sumColumn2, 1) * 100.0R, 2)), ResolveFromIndex(40554)))
            ' Subitem 5 gives the row's subitem 4 count as a share of sumColumn4, rounded and
            ' suffixed in the same way as subitem 3. For example, subitem 4 counts of 3 and 1 give
            ' a total of 4 and shares of 75 and 25. Each source item added one to some row's
            ' subitem 4 before this point, and the method returned earlier when there were no
            ' source items.
            SetSubItemText(GetSubItemAt(GetSubItems(rankItem), 5), ConcatStrings(DoubleToString(RoundValue(ParseInt(GetSubItemText(GetSubItemAt(GetSubItems(rankItem), 4))) / sumColumn4 * 100.0R, 2)), ResolveFromIndex(40554)))
        Next
    End Sub

End Class
End Namespace
