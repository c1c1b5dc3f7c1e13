Imports System.Reflection
Imports Microsoft.Win32
Imports AppSettings

''' <summary>The task editor (frmSetTask) and the batch run from the main window (invented strings from TestStrings).</summary>
Public Class TaskTests
    Implements IDisposable

    ''' <summary>
    ''' Key under which the editor and main window keep "[groups]", "[tasks]" and "[range]" during
    ''' these tests; Dispose removes it.
    ''' </summary>
    Private Const RegKey As String = "Software\normeTixTests\[task]"
    Private ReadOnly savedIni As String = BindingOptions.ConfigFilePath
    Private ReadOnly iniPath As String = TestStrings.QuietIni()

    Public Sub New()
        TestStrings.EnsureWritten()
        BindingOptions.ConfigFilePath = iniPath
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies OpenForms first, because disposing a form changes the collection while it
        ' is being enumerated.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf f Is normeTix.frmLogin Then f.Dispose()
        Next
        BindingOptions.ConfigFilePath = savedIni
        BindingOptions.IsLoggedIn = False
        File.Delete(iniPath)
        Registry.CurrentUser.DeleteSubKeyTree(RegKey, False)
    End Sub

    Private Shared Function Saved(ByVal name As String) As String
        ' The Object value is converted to String implicitly; OpenSubKey returns Nothing, and this
        ' throws, if the key was never written.
        Return Registry.CurrentUser.OpenSubKey(RegKey).GetValue(name)
    End Function

    Private Shared Sub Save(ByVal name As String, ByVal value As String)
        Registry.CurrentUser.CreateSubKey(RegKey).SetValue(name, value)
    End Sub

    ''' <summary>The saved rows as number and city only, e.g. "1a2b".</summary>
    Private Shared Function Order() As String
        ' Rows are separated by "[row]" and fields by "|"; field 0 is the number and field 5 the
        ' city, so "1|d|e|k|p|a[row]2|d|e|k|p|b" gives "1a2b".
        Return String.Concat(Split(Saved("[tasks]"), "[row]").Select(Function(r) Split(r, "|")(0) & Split(r, "|")(5)))
    End Function

    Private Shared Function Editor() As normeTix.frmSetTask
        Dim form As New normeTix.frmSetTask()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Shared Function Key(ByVal box As Control, ByVal name As String, ByVal args As EventArgs) As List(Of String)
        ' Calls the protected OnKeyPress or OnKeyUp by reflection, as if the key were typed, and
        ' returns the texts of any boxes it shows.
        Return ModalBoxes.Answer(Sub() GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {args}))
    End Function

    <Fact>
    Public Sub EditorAddsOneRowPerCheckedCityOrOneWithoutAndBatchAddsCountTimes()
        ' Groups are saved separated by "[;]"; the INI value makes g2 the preselected group.
        Save("[groups]", "g1[;]g2")
        IniFileInterop.IniFileNative.WriteIni("[S]", "[grp]", "g2", iniPath)
        Using form = Editor()
            Assert.Equal({"g1", "g2"}, form.cmbKwType.Items.Cast(Of String)())
            Assert.Equal("g2", form.cmbKwType.Text)
            ' After "[PC]" is chosen, choosing "[E4]" leaves the device showing "[M]".
            form.cmbDevice.Text = "[PC]"
            form.cmbSearch.Text = "[E4]"
            Assert.Equal("[M]", form.cmbDevice.Text)
            form.cmbPro.Text = "[P1]"
            Assert.Equal({"c1", "c2", "c3"}, Enumerable.Range(0, form.cmbCity.Items.Count).Select(Function(i) form.cmbCity.GetItemText(form.cmbCity.Items(i))))
            ' With no city checked, adding shows "[choose]" and adds nothing.
            Assert.Equal({"[choose]"}, ModalBoxes.Answer(Sub() form.btnAdd.PerformClick()))
            form.cmbCity.SetItemChecked(0, True)
            form.cmbCity.SetItemChecked(2, True)
            form.btnAdd.PerformClick()
            ' One row per checked city, numbered from 1: c1 and c3 become rows 1 and 2.
            Assert.Equal("1|[M]|[E4]|g2|[P1]|c1[row]2|[M]|[E4]|g2|[P1]|c3", Saved("[tasks]"))
            form.txtNum.Text = ""
            ' An empty count shows a box with empty text and adds no rows.
            Assert.Equal({""}, ModalBoxes.Answer(Sub() form.btnPiAdd.PerformClick()))
            Assert.Equal(2, form.lstTask.Items.Count)
            form.txtNum.Text = "2"
            ' A count of 2 appends the existing rows twice in order: rows 1c1 and 2c3 gain 3c1,
            ' 4c3, 5c1 and 6c3.
            form.btnPiAdd.PerformClick()
            Assert.Equal("1c12c33c14c35c16c3", Order())
            ' A province chosen while the three cities of [P1] are being cleared empties the list under the first change.
            form.BeginInvoke(Sub() form.cmbPro.Text = "[P0]")
            form.cmbPro.SelectedIndex = form.cmbPro.Items.IndexOf("")
            Assert.Equal("[P0]", form.cmbPro.Text)
            Assert.Equal(0, form.cmbCity.Items.Count)
            form.btnAdd.PerformClick()
            ' With no cities, Add writes one row 7 with "[all]", and the batch of 2 copies the
            ' other rows as 8 and 9 with "[nocity]".
            form.btnPiAdd.PerformClick()
            Assert.Equal("1c12c33c14c35c16c37[all]8[nocity]9[nocity]", Order())
        End Using
        Using form = Editor()
            ' A new editor reads all nine rows back from the registry; row 9 shows an empty city.
            Assert.Equal(9, form.lstTask.Items.Count)
            Assert.Equal({"9", "[M]", "[E4]", "g2", "[P0]", ""}, form.lstTask.Items(8).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))
        End Using
    End Sub

    <Fact>
    Public Sub EditorMovesDeletesAndClearsRowsRenumberingAndSavingEachTime()
        Save("[tasks]", "1|d|e|k|p|a[row]2|d|e|k|p|b[row]3|d|e|k|p|c")
        Using form = Editor()
            form.lstTask.Items(2).Selected = True
            ' Up on row 3 swaps it with row 2 and renumbers (1a2c3b); Down then restores 1a2b3c.
            form.btnUp.PerformClick()
            Assert.Equal("1a2c3b", Order())
            form.btnDown.PerformClick()
            Assert.Equal("1a2b3c", Order())
            form.lstTask.Items(1).Selected = True
            ' Two rows are deleted, leaving "1a": the row moved earlier is still selected along
            ' with row 2, and the deletion needs Yes.
            ModalBoxes.Answer(Sub() form.btnDel.PerformClick(), AddressOf ModalBoxes.Yes)
            Assert.Equal("1a", Order())
            ' Closing the confirm box without Yes keeps the row.
            ModalBoxes.Answer(Sub() form.btnClear.PerformClick())
            Assert.Equal(1, form.lstTask.Items.Count)
            ModalBoxes.Answer(Sub() form.btnClear.PerformClick(), AddressOf ModalBoxes.Yes)
            Assert.Equal(0, form.lstTask.Items.Count)
            Assert.Equal("", Saved("[tasks]"))
        End Using
    End Sub

    <Fact>
    Public Sub RangeTakesDigitsOnlyIsCheckedAgainstTheRowsAndIsRestoredWithTheInterval()
        Save("[tasks]", "1|d|e|k|p|a[row]2|d|e|k|p|b")
        Using form = Editor()
            ' With no saved range the boxes default to 1, 1 and 5.
            Assert.Equal({"1", "1", "5"}, {form.txtFrom.Text, form.txtTo.Text, form.txtJg.Text})
            Dim letter As New KeyPressEventArgs("a"c), digit As New KeyPressEventArgs("7"c)
            Key(form.txtFrom, "OnKeyPress", letter)
            Key(form.txtTo, "OnKeyPress", digit)
            ' A letter in the range boxes is replaced with ChrW(0) so it is dropped, while a digit
            ' passes through unchanged.
            Assert.Equal({ChrW(0), "7"c}, {letter.KeyChar, digit.KeyChar})
            Dim jg As New KeyPressEventArgs("x"c)
            Key(form.txtJg, "OnKeyPress", jg)
            ' The interval box drops a non-digit by setting Handled instead.
            Assert.True(jg.Handled)
            form.txtTo.Text = "3"
            ' An end of 3 with only two rows shows "[past]".
            Assert.Equal({"[past]"}, Key(form.txtTo, "OnKeyUp", New KeyEventArgs(Keys.D3)))
            form.txtFrom.Text = "2"
            form.txtTo.Text = "1"
            Assert.Equal({"[from>to]"}, Key(form.txtFrom, "OnKeyUp", New KeyEventArgs(Keys.D2)))
            ' An empty end box reads as 0 instead of failing.
            form.txtTo.Text = ""
            Assert.Equal({"[from>to]"}, Key(form.txtFrom, "OnKeyUp", New KeyEventArgs(Keys.D2)))
            form.txtTo.Text = "2"
            form.txtJg.Text = " 30 "
            ' The range is saved as from "[-]" to; the interval " 30 " comes back trimmed as "30"
            ' in the reopened editor.
            Assert.Equal("2[-]2", Saved("[range]"))
        End Using
        Using form = Editor()
            Assert.Equal({"2", "2", "30"}, {form.txtFrom.Text, form.txtTo.Text, form.txtJg.Text})
        End Using
    End Sub

    <Fact>
    Public Sub BatchRunOfSavedTasksStopsAtTheLicenceReCheck()
        ' The licence server is a hidden string and no stand-in answers, so the batch goes no further.
        BindingOptions.IsLoggedIn = True
        ' Two saved tasks and a range covering both, so the batch would run rows 1 to 2.
        Save("[tasks]", "1|[M]|[E3]|g1|[P1]|c1[row]2|[PC]|[E3]|g2|[P0]|[nocity]")
        Save("[range]", "1[-]2")
        File.WriteAllText(Application.StartupPath & "\[norank].txt", "")
        Using main As New normeTix.frmMain()
            main.Show()
            Application.DoEvents()
            ' The licence recheck shows "[noreply]" and then a box with empty text, and opens the
            ' login form; the search box shows "[E4]", lblTask is empty and Start stays enabled.
            Assert.Equal({"[noreply]", ""}, ModalBoxes.Answer(Sub() main.btnStartMulti.PerformClick()))
            Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is normeTix.frmLogin)
            Assert.Equal({"[E4]", ""}, {main.cmbSearch.Text, main.lblTask.Text})
            Assert.True(main.btnStart.Enabled)
            ' The count timer is switched off before Using disposes the form.
            main.tmrCount.Enabled = False
        End Using
        File.Delete(Application.StartupPath & "\[norank].txt")
    End Sub
End Class
