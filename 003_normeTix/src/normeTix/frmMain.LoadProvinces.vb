' Rebuilds the province list of the main form from the current choice in the search combo box.
' LoadProvinces first empties the province and city lists and enables both combo boxes. It then
' reads the search box's text and picks one of four fixed item sequences. Every list entry, and
' every value the search text is matched against, comes from ResolveFromIndex with a numeric
' index, so what each entry says lives wherever those indices resolve. The helpers GetProComboBox,
' GetCityComboBox, GetComboItems, AddComboItem, ClearComboItems and SetControlEnabled handle the
' controls; none of them is read from a field.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Data.SqlClient
Imports System.Management
Namespace normeTix
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; its only effect is on the two combo boxes. It can be
    ''' called again at any time, because it starts by clearing both lists, so repeated calls never
    ''' pile up duplicate entries.
    ''' </summary>
    Private Sub LoadProvinces()
        ' Starts as Nothing and is set once from the search box before the Select Case, so the
        ' branch is chosen by the text at the moment of the call, not by any earlier selection.
        Dim searchText As String = Nothing
        ' The province list must be emptied before the branch below appends to it. Without this,
        ' each call would add a whole sequence after the old one.
        ClearComboItems(GetComboItems(GetProComboBox(Me)))
        ' The city list is cleared but never filled here, so after this method it is empty
        ' whatever the search text is. The old cities would otherwise still point at a province
        ' list that has been replaced.
        ClearComboItems(GetComboItems(GetCityComboBox(Me)))
        ' Both combo boxes are enabled before the text is matched. So even when no case matches,
        ' the user sees them enabled, but empty.
        SetControlEnabled(GetProComboBox(Me), True)
        SetControlEnabled(GetCityComboBox(Me), True)
        ' Only the visible text of the search box is read. The match below therefore depends on
        ' that exact string and not on a selected index.
        searchText = GetComboText(GetSearchComboBox(Me))

        ' The Case values are resolved and compared in the order written, and the first equal one
        ' wins. String equality follows the project's Option Compare setting.
        Select Case searchText
            ' This first branch fills in 37 entries, the longest of the four sequences. It is the
            ' only branch that uses indices 43176, 43212 and 43220.
            Case ResolveFromIndex(2422)
                ' Each call looks up the province combo box and its item collection again, then
                ' appends one resolved string. The entries appear in the order of these lines.
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43176))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(2462))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43188))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29560))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29668))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29634))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29626))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29602))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29576))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43196))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29610))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29716))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29528))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29512))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29618))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29660))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29568))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29586))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29594))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29504))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29520))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29552))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43204))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29684))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29536))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29708))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29692))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29676))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29544))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29652))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29644))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29700))
                ' Indices 32812, 32820 and 32828 come in this branch and the third one in this
                ' order. The fourth branch lists them as 32812, 32828, 32820.
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32812))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32820))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32828))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43212))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43220))
                ' Return leaves the method straight away. Nothing follows the Select Case, so this
                ' has the same effect as ending the branch.
                Return

            ' This second branch adds 32 entries and is the shortest sequence. It uses the same
            ' core indices in a different order, leaves out 43176, 32812, 32820, 32828, 43212 and
            ' 43220, and is the only branch that adds 32788.
            Case ResolveFromIndex(2506)
                ' Index 2462 comes first in this branch and in the next two. In the first branch
                ' it is second, after 43176.
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(2462))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43188))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29560))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29634))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29668))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29576))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29602))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29626))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43196))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29512))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29528))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29610))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29618))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29660))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29716))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29568))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29586))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29594))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29504))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29552))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29520))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43204))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29536))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29684))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29692))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29708))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29544))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29644))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29652))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29676))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29700))
                ' Index 32788 is added only here. Removing it would drop that entry from the list
                ' for this search text alone.
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32788))
                Return

            ' This third branch adds 34 entries. They are the first branch's entries minus 43176,
            ' 43212 and 43220, with 43196 and 43204 moved up right after 2462.
            Case ResolveFromIndex(2526)
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(2462))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43196))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43188))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43204))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29560))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29668))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29634))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29626))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29602))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29576))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29610))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29716))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29528))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29512))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29618))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29660))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29568))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29586))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29594))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29504))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29552))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29520))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29684))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29536))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29708))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29692))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29676))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29544))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29644))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29652))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29700))
                ' These three trailing entries match the first branch's 32812, 32820 and 32828 in
                ' the same order.
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32812))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32820))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32828))
                Return

            ' This fourth branch adds 35 entries. After the leading 2462, 43196 and 43188, it
            ' lists 29504 through 29716 in ascending index order, then 43204, 32812, 32828, 32820
            ' and finally 33686, which no other branch adds.
            Case ResolveFromIndex(2550)
                ' Changes to the order of these lines change the order the user sees. Keep that in
                ' mind when comparing with the other branches, which list the same indices in
                ' different orders.
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(2462))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43196))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43188))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29504))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29512))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29520))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29528))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29536))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29544))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29552))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29560))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29568))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29576))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29586))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29594))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29602))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29610))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29618))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29626))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29634))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29644))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29652))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29660))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29668))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29676))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29684))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29692))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29700))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29708))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(29716))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(43204))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32812))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32828))
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(32820))
                ' This branch has no Return of its own. Visual Basic Case blocks do not fall
                ' through, so control still leaves the Select Case here and the method ends.
                AddComboItem(GetComboItems(GetProComboBox(Me)), ResolveFromIndex(33686))

            ' Any text that matches none of the four resolved values ends up here. This includes
            ' text the user typed and an empty box. The province and city lists stay cleared but
            ' enabled, so the user can open the lists and find nothing to choose.
            Case Else
                Return
        End Select
    End Sub

End Class
End Namespace
