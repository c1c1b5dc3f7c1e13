' Exports the ranking list view into a new folder, rebinds the licensed account to this machine
' over HTTP, saves the no-rank text box to a file on every edit, and adds Ctrl+A to that text box.
' The export builds a folder path from a registry or startup directory and the current combo box
' selections. It then fills that folder with two header-prefixed template copies, a delimited list
' file and a copy of the no-rank file, and passes the path to a late-bound call. Rebinding reads
' encrypted credentials from the registry and sends them with the machine code through
' DownloadString, which posts a UTF-8 body and returns the reply text.
Imports System.IO
Imports System.Net
Imports ListViewFileTools

Namespace normeTix
    Partial Public Class frmMain
        Inherits Form

        Private Sub ExportListViewToFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpTxt.Click

            Dim hasNoItems As Boolean
            ' The count comes from the list returned by GetRankList; zero or fewer items shows a
            ' message and returns before anything touches the disk.
            hasNoItems = GetListItemCount(GetListItems(GetRankList(Me))) <= 0
            If hasNoItems Then
                ShowMessage(ResolveFromIndex(39606), ResolveFromIndex(39626), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try

                ' An empty registry value falls back to the startup path below.
                Dim exportDir As String = ReadRegistryValue(ResolveFromIndex(40290), ResolveFromIndex(40374), "")

                Dim exportPath As Object
                Dim content As String
                Dim firstWriter As StreamWriter, secondWriter As StreamWriter, listWriter As StreamWriter
                Dim lines As String
                Dim item As ListViewItem

                ' Both branches append the same suffix, so the export root is the registry
                ' directory or the startup path.
                If exportDir = "" Then
                    exportDir = GetStartupPath() & ResolveFromIndex(40384)
                Else
                    exportDir = exportDir & ResolveFromIndex(40384)
                End If

                ' The folder name joins the formatted current time, the search, pro and city combo
                ' texts, and one of two fixed texts chosen by the device combo. It ends with the
                ' same suffix as exportDir. It is typed Object because the late-bound call below
                ' may assign it.
                exportPath = exportDir & Format(Now, ResolveFromIndex(40390)) & ResolveFromIndex(40434) & GetComboText(GetSearchComboBox(Me)) & IIf(GetComboText(GetDeviceComboBox(Me)) = ResolveFromIndex(34288), ResolveFromIndex(40440), ResolveFromIndex(40448)) & ResolveFromIndex(40434) & GetComboText(GetProComboBox(Me)) & ResolveFromIndex(39200) & GetComboText(GetCityComboBox(Me)) & ResolveFromIndex(40384)

                ' Both folders must exist before any file is copied or written into them.
                CreateParentFolder(CStr(exportPath), True)
                CreateParentFolder(CStr(exportPath & ResolveFromIndex(43566)), True)

                ' Copies overwrite, so exporting again into the same folder replaces earlier
                ' output.
                CopyFile(GetStartupPath() & ResolveFromIndex(35768), CStr(exportPath & ResolveFromIndex(43590)), True)
                CopyFile(GetStartupPath() & ResolveFromIndex(35732), CStr(exportPath & ResolveFromIndex(43614)), True)

                ' The StreamWriter opens with append False and writes a header plus the freshly
                ' copied template. The header therefore appears exactly once per export.
                content = ReadFileText(CStr(exportPath & ResolveFromIndex(43590)), GetDefaultEncoding())
                content = ResolveFromIndex(43638) & content
                firstWriter = New StreamWriter(CStr(exportPath & ResolveFromIndex(43590)), False, GetDefaultEncoding())
                WriteLineToWriter(firstWriter, content)
                CloseWriter(firstWriter)

                content = ReadFileText(CStr(exportPath & ResolveFromIndex(43614)), GetDefaultEncoding())
                content = ResolveFromIndex(43772) & content
                secondWriter = New StreamWriter(CStr(exportPath & ResolveFromIndex(43614)), False, GetDefaultEncoding())
                WriteLineToWriter(secondWriter, content)
                CloseWriter(secondWriter)

                GenerateRankingReport(GetComboText(GetSearchComboBox(Me)))

                ' The writer stays open across the loop and is closed only after the single write
                ' below.
                listWriter = New StreamWriter(CStr(exportPath & ResolveFromIndex(43566)), False, GetDefaultEncoding())

                content = ResolveFromIndex(43860)
                lines = ""

                ' ProcessEvents lets the form repaint while long lists are joined.
                For index As Integer = 0 To GetListItemCount(GetListItems(GetRankCount(Me))) - 1
                    ProcessEvents()

                    item = GetListItemAt(GetListItems(GetRankCount(Me)), index)

                    ' Each row joins the item text with sub-items 1 through 8, so the item needs
                    ' at least nine columns. Rows after the first are prefixed by a separator, so
                    ' three rows give row1, sep, row2, sep, row3, with no trailing separator.
                    If lines = "" Then
                        lines = GetItemText(item) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 1)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 2)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 3)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 4)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 5)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 6)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 7)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 8))
                    Else
                        lines = lines & ResolveFromIndex(3360) & GetItemText(item) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 1)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 2)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 3)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 4)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 5)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 6)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 7)) & ResolveFromIndex(35726) & GetSubItemText(GetSubItemAt(GetSubItems(item), 8))
                    End If
                Next

                ' The header, one separator and every row go out in one write.
                WriteLineToWriter(listWriter, content & ResolveFromIndex(3360) & lines)
                CloseWriter(listWriter)

                ' This is the same file txtNoRank_TextChanged keeps up to date, so the current
                ' no-rank text ships with the export.
                CopyFile(GetStartupPath() & ResolveFromIndex(43946), CStr(exportPath & ResolveFromIndex(43972)), True)

                ' The callee receives exportPath by reference; when copyBack(0) is set, exportPath
                ' takes whatever value the callee left.
                Dim callArgs As Object() = New Object() {exportPath}
                Dim copyBack As Boolean() = New Boolean() {True}
                LateCallMember(Nothing, TypeFromHandle(GetTypeHandleByToken(16777310)), ResolveFromIndex(43996), callArgs, Nothing, Nothing, copyBack, True)
                If copyBack(0) Then
                    exportPath = callArgs(0)
                End If

            Catch ex As Exception

                ' Any failure, including one partway through, shows one generic message and leaves
                ' already written files in place.
                ShowMessage(ResolveFromIndex(44010), MsgBoxStyle.OkOnly, ResolveFromIndex(34594))

            End Try

        End Sub


        Private Sub btnChangeMac_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeMac.Click

            Dim limitReached As Boolean

            Dim sqlValue, accountKey, accountName As String

            Dim confirmed, succeeded As Boolean

            ' For example, BiddingAccount 3 with UnusedAccount 3 stops here, while UnusedAccount 2
            ' continues.
            limitReached = AppSettings.BindingOptions.UnusedAccount >= AppSettings.BindingOptions.BiddingAccount

            If limitReached Then
                ShowMessage(ResolveFromIndex(44040) & AppSettings.BindingOptions.BiddingAccount & ResolveFromIndex(44074), MsgBoxStyle.OkOnly, ResolveFromIndex(44112))
                Exit Sub
            End If

            ' A BiddingAccount of 999 shows a fixed text instead of the number; other values show
            ' the number plus a suffix.
            confirmed = ShowMessage(ResolveFromIndex(44120) & IIf(AppSettings.BindingOptions.BiddingAccount = 999, ResolveFromIndex(1702), AppSettings.BindingOptions.BiddingAccount & ResolveFromIndex(1714)) & ResolveFromIndex(1722) & AppSettings.BindingOptions.UnusedAccount & ResolveFromIndex(44186), MsgBoxStyle.YesNo, ResolveFromIndex(1754)) = MsgBoxResult.Yes

            If Not confirmed Then Exit Sub

            ' Both registry reads default to empty and are decrypted before use.
            accountName = DecryptText(ReadRegistryValue(ResolveFromIndex(1074), ResolveFromIndex(1144), ""))

            accountKey = DecryptText(ReadRegistryValue(ResolveFromIndex(1074), ResolveFromIndex(1156), ""))

            ' The body places name, key, MachineCode, a doubly decrypted constant and PCVersion
            ' between fixed fragments.
            sqlValue = ResolveFromIndex(1766) & accountName & ResolveFromIndex(44232) & accountKey & ResolveFromIndex(1836) & AppSettings.BindingOptions.MachineCode & ResolveFromIndex(44278) & DecryptText(DecryptText(ResolveFromIndex(44300))) & ResolveFromIndex(44496) & AppSettings.BindingOptions.PCVersion & ResolveFromIndex(1592)

            ' Only an exact match with the expected reply counts as success. Exceptions from
            ' DownloadString are not caught here.
            succeeded = DownloadString(ResolveFromIndex(1912), sqlValue) = ResolveFromIndex(2020)

            If succeeded Then
                ShowMessage(ResolveFromIndex(44516) & accountName & ResolveFromIndex(44562), MsgBoxStyle.OkOnly, ResolveFromIndex(44616))
                CloseForm(Me)
            Else
                ShowMessage(ResolveFromIndex(44624), MsgBoxStyle.OkOnly, ResolveFromIndex(2058))
            End If
        End Sub

        ''' <summary>
        ''' Encodes the body as UTF-8 and sets method, content type and content length before
        ''' opening the request stream. It then writes the body, reads the whole response with a
        ''' named encoding and returns it, disposing both streams even on failure.
        ''' </summary>
        Private Shared Function DownloadString(ByVal url As Object, ByVal notiStr As Object) As String

            Dim byteArr As Byte(), lintRe As String
            Dim pobjHt As HttpWebRequest, getStream As Stream
            Dim res As WebResponse

            byteArr = GetEncodedBytes(GetUtf8Encoding(), notiStr)

            pobjHt = CreateWebRequest(url)
            SetRequestMethod(pobjHt, ResolveFromIndex(1226))
            SetRequestContentType(pobjHt, ResolveFromIndex(1238))
            ' The length must equal the bytes actually written below, or the request fails.
            SetRequestContentLength(pobjHt, byteArr.Length)

            getStream = GetRequestBodyStream(pobjHt)
            Try
                WriteStreamBytes(getStream, byteArr, 0, byteArr.Length)
            Finally
                If Not getStream Is Nothing Then DisposeObject(getStream)
            End Try

            ' The response is requested only after the request stream has been disposed, which
            ' completes the body.
            res = GetHttpResponse(pobjHt)

            Try
                Dim sr As New StreamReader(CType(GetResponseBodyStream(res), Stream), CType(GetEncodingByName(ResolveFromIndex(1308)), System.Text.Encoding))

                lintRe = ReadStreamToEnd(sr)

                CloseStreamReader(sr)
                DisposeTextReader(sr)
            Finally
                If Not res Is Nothing Then DisposeObject(res)
            End Try

            Return lintRe
        End Function


        Private Sub txtNoRank_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoRank.TextChanged

            ' Each keystroke rewrites the whole file in the startup folder with the full text box
            ' content.
            ListViewExporter.WriteTextFile(GetStartupPath() & ResolveFromIndex(43946), GetTextBoxText(GetNoRankTextBox(Me)), False, 1)
        End Sub

        Private Sub HandleSelectAllShortcut(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNoRank.KeyDown

            Dim isSelectAll As Boolean

            ' Modifiers must be exactly Control, so Ctrl+Shift+A does not match.
            isSelectAll = GetKeyModifiers(e) = Keys.Control And GetKeyCode(e) = Keys.A

            If Not isSelectAll Then Exit Sub

            SelectAllText(GetNoRankTextBox(Me))

        End Sub
    End Class
End Namespace
