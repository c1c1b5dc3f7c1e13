' Rebuilds the city list on the task form whenever the province choice changes, using a fixed
' table of strings picked by search type and province. The change handler clears the old selection
' and binding, builds a three-column DataTable, and asks GetCityList for one delimited string. It
' then splits that string into rows and binds them to cmbCity. GetCityList is Shared and touches
' no form state: it reads only its two arguments and returns either one resource entry or an empty
' string. The handler depends on the current text of cmbSearch and cmbPro, and it writes only
' cmbCity.
Namespace normeTix
    Partial Public Class frmSetTask
        Inherits Form

        '按省份加载城市列表
        Private Sub cmbPro_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPro.SelectedIndexChanged
            ' An empty list skips the deselect loop entirely. Otherwise every index still present
            ' is deselected one by one before the list is unbound.
            If cmbCity.Items.Count > 0 Then
                ' Visual Basic evaluates the end bound Count - 1 once, when the loop starts, so
                ' removals made during the loop do not shorten it. That is why the check below is
                ' needed.
                For i = 0 To cmbCity.Items.Count - 1
                    ' Pending window messages are processed between deselections, so other event
                    ' handlers, including this one, can run in the middle of the loop.
                    Application.DoEvents()
                    ' A province change handled inside DoEvents may already have emptied the list.
                    If i >= cmbCity.Items.Count Then Exit For
                    ' Deselects a single index only; other selected indices stay selected until
                    ' their turn in the loop.
                    cmbCity.SetSelected(i, False)
                Next
            End If
            ' Unbinding must come first, because a list control raises an exception when Items is
            ' modified while DataSource is set. Swapping these two lines would make Clear fail
            ' whenever an earlier province had bound a table.
            cmbCity.DataSource = Nothing
            ' From here the list is empty and unbound. It stays that way if GetCityList returns an
            ' empty string.
            cmbCity.Items.Clear()

            ' Each call builds a new table. The previous one is released when the DataSource is
            ' set to Nothing above.
            Dim dt As New DataTable
            ' The column names come from resource entries 49580 and 49600. The same entries are
            ' read again for DisplayMember and ValueMember below, so the names always match.
            ' Changing only one side would break the binding.
            Dim displayColumn As New DataColumn(GetResourceString(49580), GetType(String))
            dt.Columns.Add(displayColumn)
            Dim valueColumn As New DataColumn(GetResourceString(49600), GetType(String))
            dt.Columns.Add(valueColumn)
            ' The third column is neither displayed nor used as the value. Every row gets the same
            ' fixed entry in it.
            Dim extraColumn As New DataColumn(GetResourceString(49614), GetType(String))
            dt.Columns.Add(extraColumn)

            ' Passes the visible text of both combo boxes, not their selected values. Text that
            ' matches no Case yields an empty string.
            Dim text = GetCityList(cmbSearch.Text, cmbPro.Text)

            ' A non-empty string always splits into at least one item, so a bound table never has
            ' zero rows.
            If text <> "" Then
                ' Example: a string holding three names separated by entry 4626 gives items(0) to
                ' items(2) and therefore three rows. Adjacent separators would produce an empty
                ' item, and that becomes a row with empty text.
                Dim items = Split(text, GetResourceString(4626))
                For j = 0 To items.Length - 1
                    Dim row = dt.NewRow()
                    ' The city text goes into both the display column and the value column. As a
                    ' result, SelectedValue equals the text the user sees.
                    row(0) = items(j)
                    row(1) = items(j)
                    ' The same entry is written for every row, whatever the city.
                    row(2) = GetResourceString(42656)
                    dt.Rows.Add(row)
                Next
                ' Binding happens only after every row has been added.
                cmbCity.DataSource = dt
                ' Column 0 supplies the shown text and column 1 the value. Both are named through
                ' the same entries used when the columns were created.
                cmbCity.DisplayMember = GetResourceString(49580)
                cmbCity.ValueMember = GetResourceString(49600)
            End If
        End Sub

        ' The cities of one engine's province, joined by entry 4626. The task editor and the main
        ' window both list them.
        Friend Shared Function GetCityList(ByVal search As String, ByVal province As String) As String
            ' The value stays empty when the search type or province matches no Case. The task
            ' editor then skips binding, and the list stays cleared and unbound.
            Dim text = ""
            ' Case expressions are evaluated top to bottom until one matches. A match near the end
            ' therefore reads every earlier entry through GetResourceString first.
            Select Case search
                ' This search group has 27 province cases, running from entry 29504 to entry
                ' 29716.
                Case GetResourceString(2422)
                    Select Case province
                        Case GetResourceString(29504)
                            ' The element is built only to read it back. Its Value is the text
                            ' content just passed in, so text ends up equal to entry 49626. The
                            ' element name from entry 4690 does not affect the result, and the
                            ' element is not kept.
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(49626)).Value
                        Case GetResourceString(29512)
                            ' Entry 49754 is also returned for the same province in the 2506
                            ' group, so editing it changes both lists.
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(49754)).Value
                        Case GetResourceString(29520)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(49810)).Value
                        Case GetResourceString(29528)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(49998)).Value
                        Case GetResourceString(29536)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50104)).Value
                        Case GetResourceString(29544)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50166)).Value
                        Case GetResourceString(29552)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50254)).Value
                        Case GetResourceString(29560)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50342)).Value
                        Case GetResourceString(29568)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50416)).Value
                        Case GetResourceString(29576)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50532)).Value
                        Case GetResourceString(29586)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50630)).Value
                        Case GetResourceString(29594)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50736)).Value
                        Case GetResourceString(29602)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50824)).Value
                        Case GetResourceString(29610)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50880)).Value
                        Case GetResourceString(29618)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(50962)).Value
                        Case GetResourceString(29626)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51032)).Value
                        Case GetResourceString(29634)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51120)).Value
                        Case GetResourceString(29644)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51226)).Value
                        Case GetResourceString(29652)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51260)).Value
                        Case GetResourceString(29660)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51310)).Value
                        Case GetResourceString(29668)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51414)).Value
                        Case GetResourceString(29676)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51482)).Value
                        Case GetResourceString(29684)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51544)).Value
                        Case GetResourceString(29692)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51674)).Value
                        Case GetResourceString(29700)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51720)).Value
                        Case GetResourceString(29708)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51874)).Value
                        Case GetResourceString(29716)
                            ' Entry 51976 is shared with the same province in the 2506 group.
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51976)).Value
                    End Select
                ' This group has 28 cases: the 27 provinces of the first group plus 32788.
                ' Example: search 2422 with province 32788 passes through all 27 cases of that
                ' group without a match, so an empty string is returned.
                Case GetResourceString(2506)
                    Select Case province
                        Case GetResourceString(29504)
                            ' Apart from 49754 and 51976, the entries in this group differ from
                            ' those of the 2422 group.
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53200)).Value
                        Case GetResourceString(29512)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(49754)).Value
                        Case GetResourceString(29520)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53416)).Value
                        Case GetResourceString(29528)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52534)).Value
                        Case GetResourceString(29536)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53610)).Value
                        Case GetResourceString(29544)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53950)).Value
                        Case GetResourceString(29552)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53328)).Value
                        Case GetResourceString(29560)
                            ' Entry 52044 is returned for this province here and again in the 2550
                            ' group.
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52044)).Value
                        Case GetResourceString(29568)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52890)).Value
                        Case GetResourceString(29576)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52292)).Value
                        Case GetResourceString(29586)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53006)).Value
                        Case GetResourceString(29594)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53112)).Value
                        Case GetResourceString(29602)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52390)).Value
                        Case GetResourceString(29610)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52634)).Value
                        Case GetResourceString(29618)
                            ' Entries 52716 and 52446, used for the next two provinces, are shared
                            ' with the 2550 group as well.
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52716)).Value
                        Case GetResourceString(29626)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52446)).Value
                        Case GetResourceString(29634)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52118)).Value
                        Case GetResourceString(29644)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54038)).Value
                        Case GetResourceString(29652)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54072)).Value
                        Case GetResourceString(29660)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52786)).Value
                        Case GetResourceString(29668)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52224)).Value
                        Case GetResourceString(29676)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54122)).Value
                        Case GetResourceString(29684)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53672)).Value
                        Case GetResourceString(29692)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53802)).Value
                        Case GetResourceString(29700)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54184)).Value
                        Case GetResourceString(29708)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53848)).Value
                        Case GetResourceString(29716)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(51976)).Value
                        ' Province 32788 has a case only in this group. In the 2422 and 2526
                        ' groups it falls through and returns an empty string.
                        Case GetResourceString(32788)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54338)).Value
                    End Select
                ' This group has the same 27 provinces as the first one. None of its entries
                ' appears in any other group, so editing one here changes only this search type.
                Case GetResourceString(2526)
                    Select Case province
                        Case GetResourceString(29504)
                            ' Each province here reads its own separate entry, following the same
                            ' build-and-read-back pattern as above.
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55702)).Value
                        Case GetResourceString(29512)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55126)).Value
                        Case GetResourceString(29520)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55918)).Value
                        Case GetResourceString(29528)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55020)).Value
                        Case GetResourceString(29536)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(56288)).Value
                        Case GetResourceString(29544)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(56704)).Value
                        Case GetResourceString(29552)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55830)).Value
                        Case GetResourceString(29560)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54364)).Value
                        Case GetResourceString(29568)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55356)).Value
                        Case GetResourceString(29576)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54768)).Value
                        Case GetResourceString(29586)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55472)).Value
                        Case GetResourceString(29594)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55598)).Value
                        Case GetResourceString(29602)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54700)).Value
                        Case GetResourceString(29610)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54870)).Value
                        Case GetResourceString(29618)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55182)).Value
                        Case GetResourceString(29626)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54612)).Value
                        Case GetResourceString(29634)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54506)).Value
                        Case GetResourceString(29644)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(56812)).Value
                        Case GetResourceString(29652)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(56846)).Value
                        Case GetResourceString(29660)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(55252)).Value
                        Case GetResourceString(29668)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54438)).Value
                        Case GetResourceString(29676)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(56642)).Value
                        Case GetResourceString(29684)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(56124)).Value
                        Case GetResourceString(29692)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(56596)).Value
                        Case GetResourceString(29700)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(56962)).Value
                        Case GetResourceString(29708)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(56396)).Value
                        Case GetResourceString(29716)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54952)).Value
                    End Select
                ' This group has 28 cases: the 27 common provinces plus 33686. Seven provinces
                ' reuse the 2506 group's entries: 52044, 52716, 52446, 54038, 52224, 54122 and
                ' 53802.
                Case GetResourceString(2550)
                    Select Case province
                        Case GetResourceString(29504)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(57174)).Value
                        Case GetResourceString(29512)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(57302)).Value
                        Case GetResourceString(29520)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(57364)).Value
                        Case GetResourceString(29528)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(57556)).Value
                        Case GetResourceString(29536)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(57656)).Value
                        Case GetResourceString(29544)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(57764)).Value
                        Case GetResourceString(29552)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(57872)).Value
                        Case GetResourceString(29560)
                            ' Same entry as the 2506 group for this province. Editing that entry
                            ' changes both search types.
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52044)).Value
                        Case GetResourceString(29568)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(57960)).Value
                        Case GetResourceString(29576)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(58076)).Value
                        Case GetResourceString(29586)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(58174)).Value
                        Case GetResourceString(29594)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(58300)).Value
                        Case GetResourceString(29602)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(58404)).Value
                        Case GetResourceString(29610)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(58472)).Value
                        Case GetResourceString(29618)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52716)).Value
                        Case GetResourceString(29626)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52446)).Value
                        Case GetResourceString(29634)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(58554)).Value
                        Case GetResourceString(29644)
                            ' Entry 54038 is shared with the 2506 group, as are 52224 and 54122
                            ' further down.
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54038)).Value
                        Case GetResourceString(29652)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(58664)).Value
                        Case GetResourceString(29660)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(58780)).Value
                        Case GetResourceString(29668)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(52224)).Value
                        Case GetResourceString(29676)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(54122)).Value
                        Case GetResourceString(29684)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(58884)).Value
                        Case GetResourceString(29692)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(53802)).Value
                        Case GetResourceString(29700)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(59048)).Value
                        Case GetResourceString(29708)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(59250)).Value
                        Case GetResourceString(29716)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(59450)).Value
                        ' Province 33686 has a case only in this group. It is treated like 32788:
                        ' elsewhere it falls through and returns an empty string.
                        Case GetResourceString(33686)
                            text = New XElement(XName.Get(GetResourceString(4690), ""), GetResourceString(59518)).Value
                    End Select
            End Select
            ' The result is either the content of exactly one entry, or the empty string it
            ' started with. Nothing else is changed by the call.
            Return text
        End Function

    End Class
End Namespace
