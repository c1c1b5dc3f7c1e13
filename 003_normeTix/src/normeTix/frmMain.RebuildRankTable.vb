' Builds a ranking table from the keyword list by grouping the alternate list's rows on their
' third column. Each group counts its matched and total appearances, and then gets its share of
' all matches and of all appearances as a percentage. The work takes three passes: counting,
' summing, then dividing, since the shares need totals that only exist once counting ends.
Namespace normeTix
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "排名统计"
    Private Sub RebuildRankTable()
        Dim i As Integer
        Dim matchedTotal As Integer
        Dim allTotal As Integer
        Dim wordItem As ListViewItem
        Dim rowIndex As Integer
        Dim rankRow As Object
        Dim rankItem As ListViewItem

        ' Sorting is switched off so a newly added row stays last, which the Count - 1 index below
        ' relies on.
        GetRankCount(Me).Sorting = SortOrder.None
        GetRankCount(Me).Items.Clear()
        ' With no source rows, the table is left empty and only the status text is set.
        If GetAltList(Me).Items.Count = 0 Then
            GetStatusLabel(Me).Text = ResolveFromIndex(40510)
            Exit Sub
        End If

        For i = 0 To GetAltList(Me).Items.Count - 1
            Application.DoEvents()
            wordItem = CType(GetAltList(Me).Items(i), ListViewItem)
            ' Rows share a rank row when their third column matches, and -1 means none exists yet.
            rowIndex = FindRankRow(wordItem.SubItems(2).Text)
            If rowIndex = -1 Then
                GetRankCount(Me).Items.Add(wordItem.SubItems(1).Text)
                rowIndex = GetRankCount(Me).Items.Count - 1
                rankRow = GetRankCount(Me).Items(rowIndex)
                rankRow.SubItems.Add(wordItem.SubItems(2))
                ' The four counter columns start from the same resolved text, which CInt below
                ' must be able to parse.
                rankRow.SubItems.Add(ResolveFromIndex(1180))
                rankRow.SubItems.Add(ResolveFromIndex(1180))
                rankRow.SubItems.Add(ResolveFromIndex(1180))
                rankRow.SubItems.Add(ResolveFromIndex(1180))
            End If
            rankRow = GetRankCount(Me).Items(rowIndex)
            ' Only rows whose fifth column equals this resolved text count as matches, while every
            ' row counts as an appearance.
            If wordItem.SubItems(4).Text = ResolveFromIndex(1530) Then
                rankRow.SubItems(2).Text = CInt(rankRow.SubItems(2).Text) + 1
            End If
            rankRow.SubItems(4).Text = CInt(rankRow.SubItems(4).Text) + 1
        Next

        For i = 0 To GetRankCount(Me).Items.Count - 1
            Application.DoEvents()
            matchedTotal += CInt(GetRankCount(Me).Items(i).SubItems(2).Text)
            allTotal += CInt(GetRankCount(Me).Items(i).SubItems(4).Text)
        Next

        For i = 0 To GetRankCount(Me).Items.Count - 1
            Application.DoEvents()
            rankItem = CType(GetRankCount(Me).Items(i), ListViewItem)
            ' VB "/" divides as Double. For example, 3 of 12 matches gives 25. If nothing matched,
            ' matchedTotal and every count are 0, so dividing by 1 gives a zero share. allTotal is
            ' never 0 here, since every keyword adds one appearance.
            rankItem.SubItems(3).Text = Math.Round(CInt(rankItem.SubItems(2).Text) / Math.Max(matchedTotal, 1) * 100, 2) & ResolveFromIndex(40554)
            rankItem.SubItems(5).Text = Math.Round(CInt(rankItem.SubItems(4).Text) / allTotal * 100, 2) & ResolveFromIndex(40554)
        Next
    End Sub
#End Region

End Class

End Namespace
