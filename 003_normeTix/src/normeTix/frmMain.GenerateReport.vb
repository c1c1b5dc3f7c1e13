' Exports the rows of three list views and the lines of a text box into a four-sheet workbook
' through late-bound COM automation. It then saves the workbook under a name built from the form's
' combo box selections and opens the saved file. Every member name and literal text is looked up
' through ResolveFromIndex and invoked with CallByName, so nothing is bound at compile time.
' Sheets are filled strictly in order 1 to 4, and GenerateRankingReport runs after sheet 2 and
' before sheet 3 reads GetRankCount. While _isBusy is set, message boxes and the opening of the
' file are suppressed, and the Finally block quits and releases the automation objects on every
' path.
Namespace normeTix
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub GenerateReport()

        ' The rank list is the only list required to have rows; an empty one ends the method
        ' before any automation object is created, and the message appears only when the form is
        ' not busy.
        If GetRankList(Me).Items.Count <= 0 Then
            If Not _isBusy Then
                MessageBox.Show(ResolveFromIndex(39606), ResolveFromIndex(39626), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            Exit Sub
        End If

        ' Declared outside the Try so the Finally block can reach them; if CreateObject fails,
        ' objExcel stays Nothing and the quit call is skipped.
        Dim objExcel As Object = Nothing
        Dim objWorkbook As Object = Nothing
        Dim filePath As String = ""

        Try

            ' The empty second argument to CreateObject names no remote server, so the object is
            ' created on the local machine.
            objExcel = CreateObject(ResolveFromIndex(39648), "")
            ' The resolved name 39708 is read here as a property of a collection taken from the
            ' application object, and the result becomes the workbook; the next four lines invoke
            ' the same name as a method.
            objWorkbook = CallByName(CallByName(objExcel, ResolveFromIndex(39686), CallType.Get), ResolveFromIndex(39708), CallType.Get)

            ' Four identical calls on a collection of the workbook; the code below addresses
            ' indexes 1 to 4 through member 39734 and removes any index above 4.
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39718), CallType.Get), ResolveFromIndex(39708), CallType.Method)
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39718), CallType.Get), ResolveFromIndex(39708), CallType.Method)
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39718), CallType.Get), ResolveFromIndex(39708), CallType.Method)
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39718), CallType.Get), ResolveFromIndex(39708), CallType.Method)

            ' Loop counters shared by all four sheets; x counts 1-based sheet columns or rows,
            ' while y and z index 0-based list rows and columns.
            Dim x As Integer
            Dim y As Integer = 0
            Dim z As Integer = 0

            ''''第1个sheet
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39758), CallType.Let, ResolveFromIndex(39770))

            ' Styles the two header rows of sheet 1 across columns 1 to 11. Each cell gets the
            ' same three settings: True and 16 on a member object of the cell, and -4108 on the
            ' cell itself. DoEvents keeps the form responsive during the automation calls.
            For col As Byte = 1 To 11
                Application.DoEvents()
                CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Get, 1, col), ResolveFromIndex(39798), CallType.Get), ResolveFromIndex(39810), CallType.Let, True)
                CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Get, 1, col), ResolveFromIndex(39822), CallType.Let, -4108)
                CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Get, 1, col), ResolveFromIndex(39798), CallType.Get), ResolveFromIndex(39864), CallType.Let, 16)
                CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Get, 2, col), ResolveFromIndex(39798), CallType.Get), ResolveFromIndex(39810), CallType.Let, True)
                CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Get, 2, col), ResolveFromIndex(39822), CallType.Let, -4108)
                CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Get, 2, col), ResolveFromIndex(39798), CallType.Get), ResolveFromIndex(39864), CallType.Let, 16)
            Next

            ' Six pairs, each setting True on member 39904 of a range named by a resolved string,
            ' then writing a heading into row 1 at columns 1, 2, 4, 6, 8 and 10. The odd columns
            ' after column 1 get no heading of their own.
            CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39876), CallType.Get, ResolveFromIndex(39890)), ResolveFromIndex(39904), CallType.Let, True)
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 1, 1, ResolveFromIndex(39928))
            CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39876), CallType.Get, ResolveFromIndex(39938)), ResolveFromIndex(39904), CallType.Let, True)
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 1, 2, ResolveFromIndex(39952))
            CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39876), CallType.Get, ResolveFromIndex(39962)), ResolveFromIndex(39904), CallType.Let, True)
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 1, 4, ResolveFromIndex(39976))
            CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39876), CallType.Get, ResolveFromIndex(39986)), ResolveFromIndex(39904), CallType.Let, True)
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 1, 6, ResolveFromIndex(40000))
            CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39876), CallType.Get, ResolveFromIndex(40010)), ResolveFromIndex(39904), CallType.Let, True)
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 1, 8, ResolveFromIndex(40024))
            CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39876), CallType.Get, ResolveFromIndex(40034)), ResolveFromIndex(39904), CallType.Let, True)
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 1, 10, ResolveFromIndex(40048))

            ' Row 2 alternates two labels from column 2 to 11: text 40058 in the even columns and
            ' text 40066 in the odd ones.
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 2, ResolveFromIndex(40058))
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 3, ResolveFromIndex(40066))
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 4, ResolveFromIndex(40058))
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 5, ResolveFromIndex(40066))
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 6, ResolveFromIndex(40058))
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 7, ResolveFromIndex(40066))
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 8, ResolveFromIndex(40058))
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 9, ResolveFromIndex(40066))
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 10, ResolveFromIndex(40058))
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39784), CallType.Let, 2, 11, ResolveFromIndex(40066))

            ' Sized from the zero-based upper bounds, so a list with 3 rows and 5 columns gives
            ' arrRank(2, 4), which holds 15 cells. A row with fewer subitems than the list has
            ' columns gets empty strings in the missing cells, which keeps the block rectangular.
            Dim arrRank(GetRankList(Me).Items.Count - 1, GetRankList(Me).Columns.Count - 1) As Object
            For y = 0 To GetRankList(Me).Items.Count - 1
                Application.DoEvents()
                For z = 0 To GetRankList(Me).Columns.Count - 1
                    Application.DoEvents()
                    If z < GetRankList(Me).Items(y).SubItems.Count Then
                        arrRank(y, z) = Trim(GetRankList(Me).Items(y).SubItems(z).Text)
                    Else
                        arrRank(y, z) = ""
                    End If
                Next
            Next
            ' The whole array is written in one call into a range anchored at a resolved address
            ' and resized to rows by columns, for example 3 by 5. No guard is needed here because
            ' the check at the top guarantees at least one row.
            CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 1), ResolveFromIndex(39876), CallType.Get, ResolveFromIndex(40074)), ResolveFromIndex(40082), CallType.Get, GetRankList(Me).Items.Count, GetRankList(Me).Columns.Count), ResolveFromIndex(40098), CallType.Let, arrRank)

            ''''第2个sheet
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 2), ResolveFromIndex(39758), CallType.Let, ResolveFromIndex(40112))

            ' Unlike sheet 1, the headings here come from the list's own column texts, and sheet
            ' column x takes the text of Columns(x - 1). Each heading cell gets the same three
            ' style settings as on sheet 1.
            For x = 1 To GetAltList(Me).Columns.Count
                Application.DoEvents()
                CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 2), ResolveFromIndex(39784), CallType.Get, 1, x), ResolveFromIndex(39798), CallType.Get), ResolveFromIndex(39810), CallType.Let, True)
                CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 2), ResolveFromIndex(39784), CallType.Get, 1, x), ResolveFromIndex(39822), CallType.Let, -4108)
                CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 2), ResolveFromIndex(39784), CallType.Get, 1, x), ResolveFromIndex(39798), CallType.Get), ResolveFromIndex(39864), CallType.Let, 16)
                CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 2), ResolveFromIndex(39784), CallType.Let, 1, x, Trim(GetAltList(Me).Columns(x - 1).Text))
            Next

            ' With zero items the first upper bound is -1, which gives an array with no rows, and
            ' the loops below do not run.
            Dim arrAlt(GetAltList(Me).Items.Count - 1, GetAltList(Me).Columns.Count - 1) As Object
            For y = 0 To GetAltList(Me).Items.Count - 1
                Application.DoEvents()
                For z = 0 To GetAltList(Me).Columns.Count - 1
                    Application.DoEvents()
                    If z < GetAltList(Me).Items(y).SubItems.Count Then
                        arrAlt(y, z) = Trim(GetAltList(Me).Items(y).SubItems(z).Text)
                    Else
                        arrAlt(y, z) = ""
                    End If
                Next
            Next
            ' Sheets 2 and 3 use the same anchor string for their data block, below a one-row
            ' header. An empty list writes no block, since a range cannot be resized to no rows.
            If GetAltList(Me).Items.Count > 0 Then CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 2), ResolveFromIndex(39876), CallType.Get, ResolveFromIndex(40124)), ResolveFromIndex(40082), CallType.Get, GetAltList(Me).Items.Count, GetAltList(Me).Columns.Count), ResolveFromIndex(40098), CallType.Let, arrAlt)

            ' Runs after sheet 2 is filled and before GetRankCount is read for sheet 3, so
            ' anything it changes on the form before returning is included in sheet 3.
            GenerateRankingReport(GetSearchComboBox(Me).Text)

            ''''第3个sheet
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 3), ResolveFromIndex(39758), CallType.Let, ResolveFromIndex(40132))

            ' Sheet 3 repeats the sheet 2 pattern for the rank-count list: headings from its
            ' columns, then a trimmed rectangular block written under the same anchor only when
            ' the list has rows.
            For x = 1 To GetRankCount(Me).Columns.Count
                Application.DoEvents()
                CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 3), ResolveFromIndex(39784), CallType.Get, 1, x), ResolveFromIndex(39798), CallType.Get), ResolveFromIndex(39810), CallType.Let, True)
                CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 3), ResolveFromIndex(39784), CallType.Get, 1, x), ResolveFromIndex(39822), CallType.Let, -4108)
                CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 3), ResolveFromIndex(39784), CallType.Get, 1, x), ResolveFromIndex(39798), CallType.Get), ResolveFromIndex(39864), CallType.Let, 16)
                CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 3), ResolveFromIndex(39784), CallType.Let, 1, x, Trim(GetRankCount(Me).Columns(x - 1).Text))
            Next

            Dim arrCount(GetRankCount(Me).Items.Count - 1, GetRankCount(Me).Columns.Count - 1) As Object
            For y = 0 To GetRankCount(Me).Items.Count - 1
                Application.DoEvents()
                For z = 0 To GetRankCount(Me).Columns.Count - 1
                    Application.DoEvents()
                    If z < GetRankCount(Me).Items(y).SubItems.Count Then
                        arrCount(y, z) = Trim(GetRankCount(Me).Items(y).SubItems(z).Text)
                    Else
                        arrCount(y, z) = ""
                    End If
                Next
            Next
            If GetRankCount(Me).Items.Count > 0 Then CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 3), ResolveFromIndex(39876), CallType.Get, ResolveFromIndex(40124)), ResolveFromIndex(40082), CallType.Get, GetRankCount(Me).Items.Count, GetRankCount(Me).Columns.Count), ResolveFromIndex(40098), CallType.Let, arrCount)

            ''''第4个sheet
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 4), ResolveFromIndex(39758), CallType.Let, ResolveFromIndex(40148))

            ' Sheet 4 holds a single column, with a resolved heading in row 1 and text box line k
            ' in row k + 1. For example, three lines fill rows 2 to 4, and an empty text box
            ' leaves only the heading.
            Dim lines As String() = GetNoRankTextBox(Me).Lines
            CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 4), ResolveFromIndex(39784), CallType.Let, 1, 1, ResolveFromIndex(40160))
            If lines.Length > 0 Then
                For x = 1 To lines.Length
                    CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 4), ResolveFromIndex(39784), CallType.Let, x + 1, 1, lines(x - 1))
                Next
            End If

            ' Reads member 40214 of the cell collection of sheet 4 with no arguments and invokes
            ' method 40242 on the result.
            CallByName(CallByName(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, 4), ResolveFromIndex(39784), CallType.Get), ResolveFromIndex(40214), CallType.Get), ResolveFromIndex(40242), CallType.Method)

            ' Removes every sheet above index 4, walking from the highest index down to 5 so that
            ' each removal leaves the indexes still to be visited unchanged. For example, a count
            ' of 6 removes sheet 6 and then sheet 5, and a count of 4 or less skips the loop.
            If CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get), ResolveFromIndex(40260), CallType.Get) > 4 Then
                For i As Integer = CInt(CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get), ResolveFromIndex(40260), CallType.Get)) To 5 Step -1
                    Application.DoEvents()
                    CallByName(CallByName(objWorkbook, ResolveFromIndex(39734), CallType.Get, i), ResolveFromIndex(40274), CallType.Method)
                Next
            End If

            ' The output folder comes from a registry value and falls back to the application's
            ' startup folder when that value is empty. The same resolved suffix is appended in
            ' both branches.
            Dim folder As String = ReadRegistryValue(ResolveFromIndex(40290), ResolveFromIndex(40374), "")
            If folder = "" Then
                folder = Application.StartupPath & ResolveFromIndex(40384)
            Else
                folder = folder & ResolveFromIndex(40384)
            End If

            ' The file name joins the current time in a resolved format, the search text, one of
            ' two labels, and the texts of the province and city combo boxes. The label depends on
            ' whether the device combo box reads exactly the resolved text 34288.
            filePath = CStr(folder & Format(Now, ResolveFromIndex(40390)) & ResolveFromIndex(40434) & GetSearchComboBox(Me).Text & IIf(GetDeviceComboBox(Me).Text = ResolveFromIndex(34288), ResolveFromIndex(40440), ResolveFromIndex(40448)) & ResolveFromIndex(40434) & GetProComboBox(Me).Text & ResolveFromIndex(39200) & GetCityComboBox(Me).Text & ResolveFromIndex(40456))

            ' The workbook is saved to filePath and then closed, so the file is complete on disk
            ' before the process below opens it.
            CallByName(objWorkbook, ResolveFromIndex(40468), CallType.Method, filePath)
            CallByName(objWorkbook, ResolveFromIndex(40484), CallType.Method)

            Dim psi As New ProcessStartInfo()
            psi.FileName = filePath
            ' Opening the saved file is suppressed while busy, just like the message boxes.
            If Not _isBusy Then Process.Start(psi)

        Catch ex As Exception
            ' Err.Description reports the exception caught here, because entering a VB Catch block
            ' also fills the Err object.
            If Not _isBusy Then MessageBox.Show(Err.Description, ResolveFromIndex(1360), MessageBoxButtons.OK, MessageBoxIcon.Hand)

        Finally
            ' Runs on success and failure alike, so the automation server quits after a failure
            ' too; a server that is already gone raises nothing here. The workbook is released
            ' before the application object that owns it.
            If objExcel IsNot Nothing Then
                Try : CallByName(objExcel, ResolveFromIndex(40498), CallType.Method) : Catch : End Try
            End If
            ReleaseComObjectRef(objWorkbook)
            ReleaseComObjectRef(objExcel)

            objWorkbook = Nothing
            objExcel = Nothing

            ' The references have already been cleared to Nothing, so this collection can reclaim
            ' any remaining automation wrappers before the method returns.
            GC.Collect()
        End Try

    End Sub

End Class
End Namespace
