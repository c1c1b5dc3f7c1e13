Imports System.IO
Imports System.Net
Imports System.Text
Imports Microsoft.VisualBasic.CompilerServices
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome

Namespace normeTix
    ''' <summary>
    ''' frmMain's one-line helpers: the controls it reaches through the form, and thin wrappers
    ''' over WinForms, the VB runtime, files, HTTP, Selenium and the embedded browser.
    ''' </summary>
    Partial Public Class frmMain
        ''' <summary>Windows raises Invalidated once the handle is created, before Load, and the settings are read there; Mono does not, so it is raised here.</summary>
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            ' The base call comes first so HandleCreated handlers have run before the Invalidated
            ' handlers below see the form. On Windows the same handlers can then run a second
            ' time, so code attached to Invalidated has to tolerate repeats.
            MyBase.OnHandleCreated(e)
            ' Calling OnInvalidated directly raises the event to its handlers with the whole
            ' client area as the rectangle, without going through Invalidate.
            OnInvalidated(New InvalidateEventArgs(ClientRectangle))
        End Sub

#Region "Hidden strings"
        ''' <summary>
        ''' Shared, so it works without a form instance. Entries are fetched by integer id from
        ''' ResourceStrings on every call. VerifyLogin, for example, compares against entry 1530.
        ''' </summary>
        Friend Shared Function ResolveFromIndex(ByVal id As Integer) As String
            Return ResourceLookup.ResourceStrings.GetString(id)
        End Function
#End Region

#Region "Controls"
        ''' <summary>
        ''' Each getter takes the form as an argument instead of using Me, so a caller can read the
        ''' controls of any frmMain instance. The control itself is returned, so changes made
        ''' through it show on that form at once.
        ''' </summary>
        Friend Function GetSearchComboBox(ByVal f As frmMain) As ComboBox
            Return f.cmbSearch
        End Function
        Friend Function GetDeviceComboBox(ByVal f As frmMain) As ComboBox
            Return f.cmbDevice
        End Function
        Friend Function GetProComboBox(ByVal f As frmMain) As ComboBox
            Return f.cmbPro
        End Function
        Friend Function GetCityComboBox(ByVal f As frmMain) As ComboBox
            Return f.cmbCity
        End Function
        Friend Function GetKwTypeComboBox(ByVal f As frmMain) As ComboBox
            Return f.cmbKwType
        End Function
        Friend Function GetFromTextBox(ByVal f As frmMain) As TextBox
            Return f.txtFrom
        End Function
        Friend Function GetKwTextBox(ByVal f As frmMain) As TextBox
            Return f.txtKw
        End Function
        Friend Function GetNoRankTextBox(ByVal f As frmMain) As TextBox
            Return f.txtNoRank
        End Function
        Friend Function GetKwCountLabel(ByVal f As frmMain) As Label
            Return f.lblKwCount
        End Function
        Friend Function GetStatusLabel(ByVal f As frmMain) As ToolStripStatusLabel
            Return f.lblStatus
        End Function
        Friend Function GetStartButton(ByVal f As frmMain) As Button
            Return f.btnStart
        End Function
        Friend Function GetCountButton(ByVal f As frmMain) As Button
            Return f.btnCount
        End Function
        Friend Function GetClearResultButton(ByVal f As frmMain) As Button
            Return f.btnClearResult
        End Function
        Friend Function GetTxtExportButton(ByVal f As frmMain) As Button
            Return f.btnExpTxt
        End Function
        Friend Function GetExportButton(ByVal f As frmMain) As Button
            Return f.btnExp
        End Function
        Friend Function GetRankList(ByVal f As frmMain) As ListView
            Return f.rankList
        End Function
        ''' <summary>
        ''' GetAltList returns the list field chuangyiList. The name of the getter and the name of
        ''' the field differ here.
        ''' </summary>
        Friend Function GetAltList(ByVal f As frmMain) As ListView
            Return f.chuangyiList
        End Function
        Friend Function GetRankCount(ByVal f As frmMain) As ListView
            Return f.rankCountList
        End Function
        Friend Function GetBaiduBackPage(ByVal f As frmMain) As TabPage
            Return f.pageBaiduBack
        End Function
        Friend Function GetMainTab(ByVal f As frmMain) As TabControl
            Return f.tabMain
        End Function
        Friend Function GetResultTab(ByVal f As frmMain) As TabControl
            Return f.tabResult
        End Function
        Friend Function GetPageRankResult(ByVal f As frmMain) As TabPage
            Return f.pageRankResult
        End Function
        Friend Function GetGroupBox1(ByVal f As frmMain) As GroupBox
            Return f.GroupBox1
        End Function
        ''' <summary>
        ''' This getter's name does not follow its field name tmrStatus. Search for the field when
        ''' tracing who starts or stops that timer.
        ''' </summary>
        Friend Function GetCheckBackTimerObject(ByVal f As frmMain) As Timer
            Return f.tmrStatus
        End Function
        Friend Function GetCountTimer(ByVal f As frmMain) As Timer
            Return f.tmrCount
        End Function
        ''' <summary>
        ''' There are getters only for ColumnHeader2 through ColumnHeader11, one per header. Callers
        ''' pair them with SetColumnHeaderWidth to resize result columns.
        ''' </summary>
        Friend Function GetColumnHeader2(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader2
        End Function
        Friend Function GetColumnHeader3(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader3
        End Function
        Friend Function GetColumnHeader4(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader4
        End Function
        Friend Function GetColumnHeader5(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader5
        End Function
        Friend Function GetColumnHeader6(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader6
        End Function
        Friend Function GetColumnHeader7(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader7
        End Function
        Friend Function GetColumnHeader8(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader8
        End Function
        Friend Function GetColumnHeader9(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader9
        End Function
        Friend Function GetColumnHeader10(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader10
        End Function
        Friend Function GetColumnHeader11(ByVal f As frmMain) As ColumnHeader
            Return f.ColumnHeader11
        End Function
        ''' <summary>
        ''' Each getter below reads a property of My.Forms. Reading that property creates the
        ''' default instance when none exists, so a form obtained after it was closed is a fresh
        ''' one.
        ''' </summary>
        Friend Function GetForms() As My.MyProject.MyForms
            Return My.Forms
        End Function
        Friend Function GetFrmSet(ByVal holder As My.MyProject.MyForms) As frmSet
            Return holder.frmSet
        End Function
        Friend Function GetFrmSetUserPw(ByVal holder As My.MyProject.MyForms) As frmSetUserPw
            Return holder.frmSetUserPw
        End Function
        Friend Function GetFrmChrome(ByVal holder As My.MyProject.MyForms) As frmChrome
            Return holder.frmChrome
        End Function
        Friend Function GetLoginForm(ByVal holder As My.MyProject.MyForms) As frmLogin
            Return holder.frmLogin
        End Function
#End Region

#Region "Control and UI wrappers"
        ''' <summary>
        ''' Index-based access throws ArgumentOutOfRangeException for any index outside 0 to Count -
        ''' 1.
        ''' </summary>
        Friend Function GetComboItemCount(ByVal items As ComboBox.ObjectCollection) As Integer
            Return items.Count
        End Function
        Friend Function GetComboBoxItem(ByVal items As ComboBox.ObjectCollection, ByVal index As Integer) As Object
            Return items(index)
        End Function
        Friend Sub RemoveComboItemAt(ByVal items As ComboBox.ObjectCollection, ByVal index As Integer)
            ' RemoveAt moves every later item down one place. A loop that removes items must walk
            ' backwards, or must not advance the index after a removal.
            items.RemoveAt(index)
        End Sub
        Friend Sub SetComboBoxText(ByVal box As ComboBox, ByVal text As String)
            box.Text = text
        End Sub
        ''' <summary>
        ''' SelectedIndex is -1 when no list entry is chosen, including when the user typed free
        ''' text or SetComboBoxText set text that matches no item.
        ''' </summary>
        Friend Function GetComboSelectedIndex(ByVal box As ComboBox) As Integer
            Return box.SelectedIndex
        End Function
        Friend Function GetListItems(ByVal list As ListView) As ListView.ListViewItemCollection
            Return list.Items
        End Function
        Friend Sub AddListItem(ByVal items As ListView.ListViewItemCollection, ByVal text As String)
            ' Add creates a new row whose first column is text and returns it, but this wrapper
            ' discards the returned row. Callers must fetch the row again to add sub-items. When
            ' sorting is on, the new row may not be at the end.
            items.Add(text)
        End Sub
        Friend Sub ClearListItems(ByVal items As ListView.ListViewItemCollection)
            items.Clear()
        End Sub
        Friend Function GetListItemCount(ByVal items As ListView.ListViewItemCollection) As Integer
            Return items.Count
        End Function
        Friend Function GetListItemAt(ByVal items As ListView.ListViewItemCollection, ByVal index As Integer) As ListViewItem
            Return items(index)
        End Function
        ''' <summary>
        ''' Sub-item 0 is the item's own text, and each AddSubItem call appends the next column (1,
        ''' 2, ...). FindRankRow depends on column 1 holding the title.
        ''' </summary>
        Friend Function GetSubItems(ByVal item As ListViewItem) As ListViewItem.ListViewSubItemCollection
            Return item.SubItems
        End Function
        Friend Sub AddSubItem(ByVal subItems As ListViewItem.ListViewSubItemCollection, ByVal text As String)
            subItems.Add(text)
        End Sub
        Friend Function GetSubItemAt(ByVal subItems As ListViewItem.ListViewSubItemCollection, ByVal index As Integer) As ListViewItem.ListViewSubItem
            Return subItems(index)
        End Function
        Friend Function GetSubItemText(ByVal subItem As ListViewItem.ListViewSubItem) As String
            Return subItem.Text
        End Function
        Friend Sub SetSubItemText(ByVal subItem As ListViewItem.ListViewSubItem, ByVal text As String)
            subItem.Text = text
        End Sub
        Friend Function GetItemText(ByVal item As ListViewItem) As String
            Return item.Text
        End Function
        Friend Sub SetSorting(ByVal list As ListView, ByVal order As SortOrder)
            ' Ascending or Descending sorts rows by their first-column text and keeps later
            ' additions in that order. None leaves rows in insertion order.
            list.Sorting = order
        End Sub
        Friend Sub SetColumnHeaderWidth(ByVal header As ColumnHeader, ByVal width As Integer)
            header.Width = width
        End Sub
        Friend Function GetTextBoxText(ByVal box As TextBox) As String
            Return box.Text
        End Function
        Friend Sub SetTextBoxText(ByVal box As TextBox, ByVal text As String)
            box.Text = text
        End Sub
        Friend Sub SetTextBoxReadOnly(ByVal box As TextBox, ByVal value As Boolean)
            box.ReadOnly = value
        End Sub
        Friend Sub SelectAllText(ByVal box As TextBox)
            box.SelectAll()
        End Sub
        Friend Function GetLines(ByVal box As TextBox) As String()
            ' Lines splits the text at line breaks. An empty box gives an empty array, and a
            ' trailing line break adds a final empty line.
            Return box.Lines
        End Function
        Friend Function GetButtonText(ByVal button As Button) As String
            Return button.Text
        End Function
        Friend Sub SetButtonText(ByVal button As Button, ByVal text As String)
            button.Text = text
        End Sub
        Friend Sub SetItemText(ByVal item As ToolStripItem, ByVal text As String)
            item.Text = text
        End Sub
        Friend Function IsControlEnabled(ByVal c As Control) As Boolean
            ' Enabled also reads False when any parent container is disabled, even if this
            ' control's own setting is True.
            Return c.Enabled
        End Function
        Friend Sub SetParentControl(ByVal c As Control, ByVal parent As Control)
            ' Assigning Parent moves the control out of its old container into the new one. Its
            ' Location is then relative to the new parent.
            c.Parent = parent
        End Sub
        Friend Sub SetSelectedTab(ByVal tabs As TabControl, ByVal page As TabPage)
            tabs.SelectedTab = page
        End Sub
        Friend Sub SetGroupBoxText(ByVal box As GroupBox, ByVal text As String)
            box.Text = text
        End Sub
        Friend Sub SetTimerEnabled(ByVal t As Timer, ByVal enabled As Boolean)
            ' True starts the timer's Tick events and False stops them. The timer keeps its
            ' interval, so re-enabling it restarts the count from zero.
            t.Enabled = enabled
        End Sub
        Friend Sub SetControlLocation(ByVal c As Control, ByVal location As Point)
            c.Location = location
        End Sub
        Friend Sub SetControlWidth(ByVal c As Control, ByVal width As Integer)
            c.Width = width
        End Sub
        Friend Sub SetControlHeight(ByVal c As Control, ByVal height As Integer)
            c.Height = height
        End Sub
        Friend Sub SetControlAnchor(ByVal c As Control, ByVal anchor As AnchorStyles)
            c.Anchor = anchor
        End Sub
        Friend Sub ShowControl(ByVal f As Form)
            ' Despite its name this takes a Form. Show is modeless and returns at once, so code
            ' after it runs while the form is open.
            f.Show()
        End Sub
        Friend Sub CloseForm(ByVal f As Form)
            f.Close()
        End Sub
        Friend Sub SetFormText(ByVal f As Form, ByVal text As String)
            f.Text = text
        End Sub
        Friend Sub SetTopMost(ByVal f As Form, ByVal value As Boolean)
            f.TopMost = value
        End Sub
        Friend Sub SetWindowState(ByVal f As Form, ByVal state As FormWindowState)
            f.WindowState = state
        End Sub
        Friend Function ShowMessage(ByVal prompt As Object, ByVal buttons As MsgBoxStyle, ByVal title As Object) As MsgBoxResult
            ' The two ShowMessage overloads return different enums. The MsgBox one gives
            ' MsgBoxResult and the MessageBox one gives DialogResult, so callers must compare
            ' against the enum of the overload they used.
            Return MsgBox(prompt, buttons, title)
        End Function
        Friend Function ShowMessage(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
        Friend Function ShowInputBox(ByVal prompt As String, ByVal title As String, ByVal defaultResponse As String, ByVal x As Integer, ByVal y As Integer) As String
            ' InputBox returns "" both when the user cancels and when the user submits an empty
            ' answer, so callers cannot tell the two apart. Passing -1 for x and y centres the
            ' box.
            Return InputBox(prompt, title, defaultResponse, x, y)
        End Function
        Friend Sub ProcessEvents()
            ' DoEvents runs queued window messages on the spot. Click and timer handlers can
            ' therefore run re-entrantly in the middle of whatever loop called this.
            Application.DoEvents()
        End Sub

        ''' <summary>Waits ms milliseconds, pumping messages meanwhile so a stop click is seen.</summary>
        Friend Sub Pause(ByVal ms As Integer)
            ' The wait is measured with a Stopwatch, so the time spent handling messages counts
            ' toward ms. A slow handler can still make the wait overshoot.
            Dim watch As Stopwatch = Stopwatch.StartNew()
            ' With ms at 0 or below, the loop body never runs and the method returns without
            ' pumping. With ms = 1000, the loop runs roughly 100 times.
            Do While watch.ElapsedMilliseconds < ms
                ProcessEvents()
                ' The 10 ms sleep keeps the loop from spinning a CPU core while it waits.
                Threading.Thread.Sleep(10)
            Loop
        End Sub

        Friend Sub SetCrossThreadCheck(ByVal value As Boolean)
            ' The flag is Shared, so setting it affects every control in the process, not just
            ' this form. With False, touching a control from a worker thread raises no exception
            ' in the debugger.
            Control.CheckForIllegalCrossThreadCalls = value
        End Sub
        Friend Sub ExitApplication()
            ' The process ends at once with exit code 0. Forms are not closed through their
            ' FormClosing handlers, so nothing is saved on that path.
            Environment.Exit(0)
        End Sub
        Friend Function GetDefaultBackColor() As Color
            ' SystemColors.Control is the current theme's face colour, suited to resetting a
            ' control's BackColor.
            Return SystemColors.Control
        End Function
        Friend Function GetKeyModifiers(ByVal e As KeyEventArgs) As System.Windows.Forms.Keys
            ' Modifiers holds only the Ctrl, Shift and Alt flags, and KeyCode holds the key
            ' without them. For Ctrl+A these give Keys.Control and Keys.A.
            Return e.Modifiers
        End Function
        Friend Function GetKeyCode(ByVal e As KeyEventArgs) As System.Windows.Forms.Keys
            Return e.KeyCode
        End Function
        Friend Function GetKeyChar(ByVal e As KeyPressEventArgs) As Char
            Return e.KeyChar
        End Function
        Friend Sub SetKeyHandled(ByVal e As KeyPressEventArgs, ByVal handled As Boolean)
            ' Handled = True in KeyPress discards the typed character. Combined with IsDigitChar,
            ' this lets a box drop everything but digits and any keys the caller lets through.
            e.Handled = handled
        End Sub
        Friend Function IsDigitChar(ByVal c As Char) As Boolean
            ' Char.IsDigit accepts any Unicode decimal digit, not only 0 to 9.
            Return Char.IsDigit(c)
        End Function
#End Region

#Region "String and VB-runtime wrappers"
        ''' <summary>
        ''' The text between startMark and endMark: the first such piece when sep is "", else every
        ''' piece joined by sep. No piece (or an empty marker) gives "".
        ''' </summary>
        Friend Function GetBetween(ByVal text As String, ByVal startMark As String, ByVal endMark As String, ByVal sep As String) As String
            ' Positions are 1-based, as InStr and Mid expect.
            Dim result As String = ""
            Dim position As Integer = 1
            ' Either marker being empty gives "" at once. If text is Nothing, InStr finds nothing
            ' and the loop ends with "".
            If startMark = "" Or endMark = "" Then Return ""
            Do
                ' Search for the start marker from position. After each piece, position moves past
                ' that piece's end marker, so pieces never overlap.
                Dim first As Integer = InStr(position, text, startMark, CompareMethod.Binary)
                If first = 0 Then Exit Do
                first += Len(startMark)
                Dim last As Integer = InStr(first, text, endMark, CompareMethod.Binary)
                ' A start marker with no end marker after it ends the whole scan, even when later
                ' text would still match.
                If last = 0 Then Exit Do
                ' Worked example: text "a[x]b[y]c" with markers "[" and "]". The start is found at
                ' 2, so first becomes 3 and last is 4, and Mid gives "x". position becomes 5, and
                ' the next pass finds "y" between 7 and 8. The scan stops at 9, and with sep ","
                ' the method returns "x,y".
                Dim piece As String = Mid(text, first, last - first)
                If sep = "" Then Return piece
                ' Because an empty result counts as "nothing yet", leading empty pieces vanish.
                ' "[][y]" with sep "," gives "y", not ",y".
                result = If(result = "", piece, result & sep & piece)
                position = last + Len(endMark)
            Loop
            Return result
        End Function

        Friend Function ExtractBetween(ByVal text As String, ByVal startMark As String, ByVal endMark As String, ByVal sep As String) As String
            ' Gives the same result as GetBetween for every input.
            Return GetBetween(text, startMark, endMark, sep)
        End Function
        Friend Function ReplaceText(ByVal text As String, ByVal find As String, ByVal replacement As String, ByVal start As Integer, ByVal count As Integer, ByVal compare As CompareMethod) As String
            ' Strings.Replace returns the text only from start onward, so start = 3 drops the
            ' first two characters. A count of -1 replaces every match.
            Return Strings.Replace(text, find, replacement, start, count, compare)
        End Function
        Friend Function SplitText(ByVal text As String, ByVal delimiter As String, ByVal limit As Integer, ByVal compare As CompareMethod) As String()
            ' A limit of -1 returns every piece. A positive limit stops splitting after that many
            ' pieces, and the last piece holds the rest of the text.
            Return Strings.Split(text, delimiter, limit, compare)
        End Function
        Friend Function TrimText(ByVal text As String) As String
            ' Strings.Trim removes spaces but not tabs or line breaks, and returns "" for Nothing.
            Return Strings.Trim(text)
        End Function
        Friend Function ConcatStrings(ByVal a As String, ByVal b As String) As String
            Return String.Concat(a, b)
        End Function
        Friend Function ConcatThreeStrings(ByVal a As String, ByVal b As String, ByVal c As String) As String
            Return String.Concat(a, b, c)
        End Function
        Friend Function ConcatFourStrings(ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String) As String
            Return String.Concat(a, b, c, d)
        End Function
        Friend Function ConcatObjects(ByVal a As Object, ByVal b As Object) As Object
            ' Follows the & operator: both values are turned into text, with Nothing as "", and
            ' the result is returned as Object.
            Return Operators.ConcatenateObject(a, b)
        End Function
        Friend Function CompareStrings(ByVal a As String, ByVal b As String, ByVal textCompare As Boolean) As Integer
            ' Returns a negative number, 0 or a positive number. textCompare = True ignores case,
            ' and Nothing compares equal to "".
            Return Operators.CompareString(a, b, textCompare)
        End Function
        Friend Function IsEqual(ByVal a As Object, ByVal b As Object, ByVal textCompare As Boolean) As Boolean
            ' Uses VB = rules on Object operands. Numbers are widened and compared by value, and
            ' strings go through CompareString.
            Return Operators.ConditionalCompareObjectEqual(a, b, textCompare)
        End Function
        Friend Function OrValues(ByVal a As Object, ByVal b As Object) As Object
            ' OrObject performs logical Or for Booleans and bitwise Or for integers.
            Return Operators.OrObject(a, b)
        End Function
        Friend Function NotValue(ByVal a As Object) As Object
            ' NotObject is logical for Booleans and bitwise for integers, so Not 0 gives -1.
            Return Operators.NotObject(a)
        End Function
        Friend Function SubtractValues(ByVal a As Object, ByVal b As Object) As Object
            Return Operators.SubtractObject(a, b)
        End Function
        Friend Function ToBoolValue(ByVal value As Object) As Boolean
            ' The text "True" or "False" and any number convert; a nonzero number gives True.
            ' Other text throws InvalidCastException.
            Return Conversions.ToBoolean(value)
        End Function
        Friend Function ToIntValue(ByVal value As Object) As Integer
            ' Fractions round half to even, so "2.5" gives 2 and "3.5" gives 4. Nothing gives 0,
            ' while "" or non-numeric text throws InvalidCastException.
            Return Conversions.ToInteger(value)
        End Function
        Friend Function ToByteValue(ByVal value As Object) As Byte
            ' Throws OverflowException for values outside 0 to 255.
            Return Conversions.ToByte(value)
        End Function
        Friend Function ToText(ByVal value As Object) As String
            Return Conversions.ToString(value)
        End Function
        Friend Function ParseInt(ByVal text As String) As Integer
            ' Follows the same rules as ToIntValue: "12" gives 12 and "" throws.
            Return Conversions.ToInteger(text)
        End Function
        Friend Function IntToText(ByVal value As Integer) As String
            Return Conversions.ToString(value)
        End Function
        Friend Function DoubleToString(ByVal value As Double) As String
            Return Conversions.ToString(value)
        End Function
        Friend Function RoundValue(ByVal value As Double, ByVal digits As Integer) As Double
            ' Math.Round rounds halves to even, so RoundValue(0.125, 2) gives 0.12.
            Return Math.Round(value, digits)
        End Function
        Friend Function ConvertToType(ByVal value As Object, ByVal type As Type) As Object
            ' Uses VB conversion rules rather than Convert.ChangeType, so text such as "12" can
            ' become an Integer.
            Return Conversions.ChangeType(value, type)
        End Function
        Friend Function GetObjectValue(ByVal value As Object) As Object
            ' A boxed value type comes back as a fresh copy, so two holders never share one
            ' mutable struct. Reference types come back unchanged.
            Return Runtime.CompilerServices.RuntimeHelpers.GetObjectValue(value)
        End Function
        Friend Function SelectIf(ByVal condition As Boolean, ByVal truePart As Object, ByVal falsePart As Object) As Object
            ' IIf evaluates both parts before choosing one, so any side effects or exceptions in
            ' the unused part still happen.
            Return IIf(condition, truePart, falsePart)
        End Function
        Friend Function FindSubstringIndex(ByVal text As String, ByVal find As String, ByVal compare As CompareMethod) As Integer
            ' Returns a 1-based index, 0 when find is absent, and 1 when find is "".
            Return InStr(text, find, compare)
        End Function
        Friend Function GetRightText(ByVal text As String, ByVal length As Integer) As String
            ' Asking for more characters than the text holds returns the whole text. Nothing gives
            ' "".
            Return Strings.Right(text, length)
        End Function
        Friend Function GetLength(ByVal text As String) As Integer
            ' Len(Nothing) is 0, so callers need no separate null check.
            Return Len(text)
        End Function
#End Region

#Region "Late binding"
        Friend Function LateGetMember(ByVal instance As Object, ByVal type As Type, ByVal name As String, ByVal args As Object(), ByVal argNames As String(), ByVal typeArgs As Type(), ByVal copyBack As Boolean()) As Object
            ' The member is resolved by name at run time. With instance Nothing and a type given,
            ' a Shared member of that type is used. A True entry in copyBack writes a ByRef
            ' argument's new value back into args.
            Return NewLateBinding.LateGet(instance, type, name, args, argNames, typeArgs, copyBack)
        End Function
        Friend Function LateCallMember(ByVal instance As Object, ByVal type As Type, ByVal name As String, ByVal args As Object(), ByVal argNames As String(), ByVal typeArgs As Type(), ByVal copyBack As Boolean(), ByVal ignoreReturn As Boolean) As Object
            ' ignoreReturn marks a call whose result the caller drops, the same as a Sub-style
            ' call.
            Return NewLateBinding.LateCall(instance, type, name, args, argNames, typeArgs, copyBack, ignoreReturn)
        End Function
        Friend Sub LateSetMember(ByVal instance As Object, ByVal type As Type, ByVal name As String, ByVal args As Object(), ByVal argNames As String(), ByVal typeArgs As Type(), ByVal optimisticSet As Boolean, ByVal rValueBase As Boolean)
            ' optimisticSet = True lets the set be skipped when the member cannot be assigned,
            ' instead of throwing.
            NewLateBinding.LateSetComplex(instance, type, name, args, argNames, typeArgs, optimisticSet, rValueBase)
        End Sub
        ''' <summary>
        ''' Its one caller passes the original assembly's type reference 16777310 (0x0100005E) for a
        ''' late-bound Shared call with the export folder, the shape VB compiles Process.Start(folder)
        ''' to when folder is an Object (OpenOutputFolder opens a folder the same way).
        ''' </summary>
        Friend Function GetTypeHandleByToken(ByVal token As Integer) As RuntimeTypeHandle
            ' The token argument is never read. TypeFromHandle(GetTypeHandleByToken(anything)) is
            ' always GetType(Process).
            Return GetType(Process).TypeHandle
        End Function
        Friend Function TypeFromHandle(ByVal handle As RuntimeTypeHandle) As Type
            Return Type.GetTypeFromHandle(handle)
        End Function
#End Region

#Region "Configuration, registry and crypto"
        Friend Function ReadIni(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal path As String) As String
            ' Arguments pass straight through in the order section, key, default value, file path.
            Return IniFileInterop.IniFileNative.ReadIniValue(section, key, defaultValue, path)
        End Function
        Friend Function ReadRegistryValue(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return RegistryAccess.RegistryValueReader.ReadRegistryValue(section, key, defaultValue)
        End Function
        Friend Sub WriteRegistryValue(ByVal section As String, ByVal key As String, ByVal value As String)
            RegistryAccess.RegistryValueReader.WriteRegistryValue(section, key, value)
        End Sub
        Friend Function DecryptText(ByVal text As String) As String
            Return TextCipher.Decrypt(text)
        End Function
#End Region

#Region "Files, streams and HTTP"
        Friend Function GetStartupPath() As String
            ' StartupPath is the folder of the executable, not the working directory, so paths
            ' built on it stay valid if the working directory changes.
            Return Application.StartupPath
        End Function
        Friend Function GetDefaultEncoding() As Encoding
            ' Encoding.Default depends on the runtime and the system settings. A file written with
            ' it can read differently on another machine.
            Return Encoding.Default
        End Function
        Friend Shared Function GetUtf8Encoding() As Encoding
            Return Encoding.UTF8
        End Function
        Friend Shared Function GetEncodingByName(ByVal name As String) As Encoding
            ' An unknown encoding name throws ArgumentException.
            Return Encoding.GetEncoding(name)
        End Function
        Friend Shared Function GetEncodedBytes(ByVal enc As Encoding, ByVal text As Object) As Byte()
            ' The value is turned into text before encoding, so 12 becomes the bytes of "12".
            Return enc.GetBytes(CStr(text))
        End Function
        Friend Sub WriteLineToWriter(ByVal writer As StreamWriter, ByVal text As String)
            writer.WriteLine(text)
        End Sub
        Friend Sub CloseWriter(ByVal writer As StreamWriter)
            ' Close flushes buffered text. Lines written without a later Close can be missing from
            ' the file.
            writer.Close()
        End Sub
        Friend Function ReadFileText(ByVal path As String, ByVal enc As Encoding) As String
            ' A byte-order mark at the start of the file takes precedence over enc.
            Return File.ReadAllText(path, enc)
        End Function
        Friend Sub CopyFile(ByVal source As String, ByVal target As String, ByVal overwrite As Boolean)
            ' With overwrite False, an existing target throws IOException.
            File.Copy(source, target, overwrite)
        End Sub
        Friend Function FileExists(ByVal path As String) As Boolean
            Return File.Exists(path)
        End Function
        Friend Sub DeleteFile(ByVal path As String)
            ' File.Delete does nothing, without error, when the file does not exist.
            File.Delete(path)
        End Sub
        ''' <summary>Creates the folder that holds path.</summary>
        Friend Sub CreateParentFolder(ByVal path As String, ByVal create As Boolean)
            ' The create argument is not read. Intermediate folders are created too, and an
            ' existing folder is left alone. A path with no folder part makes GetDirectoryName
            ' give "", which CreateDirectory rejects.
            Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        End Sub
        Friend Shared Function ReadStreamToEnd(ByVal reader As StreamReader) As String
            ' Reads from the reader's current position to the end, so text already read is not
            ' returned again.
            Return reader.ReadToEnd()
        End Function
        Friend Shared Sub CloseStreamReader(ByVal reader As StreamReader)
            reader.Close()
        End Sub
        Friend Shared Sub DisposeTextReader(ByVal reader As TextReader)
            reader.Dispose()
        End Sub
        Friend Shared Sub DisposeObject(ByVal value As IDisposable)
            value.Dispose()
        End Sub
        Friend Function OpenReadUrl(ByVal client As WebClient, ByVal url As String) As Stream
            ' The returned stream holds the connection open until the caller disposes it.
            Return client.OpenRead(url)
        End Function
        Friend Shared Function CreateWebRequest(ByVal url As Object) As HttpWebRequest
            ' The cast throws InvalidCastException when the URL's scheme does not produce an
            ' HttpWebRequest, for example a file: URL.
            Return CType(WebRequest.Create(CStr(url)), HttpWebRequest)
        End Function
        Friend Shared Sub SetRequestMethod(ByVal request As HttpWebRequest, ByVal method As String)
            request.Method = method
        End Sub
        Friend Shared Sub SetRequestContentType(ByVal request As HttpWebRequest, ByVal contentType As String)
            request.ContentType = contentType
        End Sub
        Friend Shared Sub SetRequestContentLength(ByVal request As HttpWebRequest, ByVal length As Long)
            ' Set this before GetRequestBodyStream. Exactly that many bytes must then be written:
            ' a 10-byte body needs length 10, then WriteStreamBytes(stream, bytes, 0, 10).
            request.ContentLength = length
        End Sub
        Friend Shared Function GetRequestBodyStream(ByVal request As HttpWebRequest) As Stream
            Return request.GetRequestStream()
        End Function
        Friend Shared Sub WriteStreamBytes(ByVal stream As Stream, ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            stream.Write(buffer, offset, count)
        End Sub
        Friend Shared Function GetHttpResponse(ByVal request As HttpWebRequest) As WebResponse
            ' A 4xx or 5xx status makes GetResponse throw WebException instead of returning a
            ' response.
            Return request.GetResponse()
        End Function
        Friend Shared Function GetResponseBodyStream(ByVal response As WebResponse) As Stream
            Return response.GetResponseStream()
        End Function
        Friend Sub ReleaseComObjectRef(ByVal value As Object)
            ' The guard makes Nothing and ordinary .NET objects pass through silently instead of
            ' making ReleaseComObject throw.
            If value IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(value) Then Runtime.InteropServices.Marshal.ReleaseComObject(value)
        End Sub
        ''' <summary>The host of url ("" when url is not an absolute URL).</summary>
        Friend Function GetDomain(ByVal unused As String, ByVal url As String, ByVal engine As String) As String
            ' The unused and engine arguments are not read. The host is returned without port or
            ' path.
            Dim parsed As Uri = Nothing
            ' A URL without a scheme fails TryCreate as absolute, so a bare host such as one typed
            ' by the user gives "".
            Return If(Uri.TryCreate(url, UriKind.Absolute, parsed), parsed.Host, "")
        End Function
#End Region

#Region "Selenium and processes"
        Friend Sub QuitDriver(ByVal driver As IWebDriver)
            ' Quit closes every browser window and ends the driver service. The driver cannot be
            ' used afterwards.
            driver.Quit()
        End Sub
        Friend Function GetWindowHandle(ByVal driver As IWebDriver) As String
            Return driver.CurrentWindowHandle
        End Function
        Friend Function GetPageSource(ByVal driver As IWebDriver) As String
            Return driver.PageSource
        End Function
        Friend Function CreateChromeDriverService() As ChromeDriverService
            ' The default service looks for the chromedriver executable in the working folder or
            ' on PATH.
            Return ChromeDriverService.CreateDefaultService()
        End Function
        Friend Sub SetHideCommandPromptWindow(ByVal service As ChromeDriverService, ByVal hide As Boolean)
            ' Takes effect only if set before the driver is created from this service.
            service.HideCommandPromptWindow = hide
        End Sub
        Friend Sub AddChromeArguments(ByVal options As ChromeOptions, ByVal arguments As String())
            ' Arguments become Chrome command-line switches. They must be added before the driver
            ' is created from these options.
            options.AddArguments(arguments)
        End Sub
        Friend Function ManageBrowser(ByVal driver As IWebDriver) As IOptions
            Return driver.Manage()
        End Function
        Friend Function GetWindow(ByVal options As IOptions) As IWindow
            Return options.Window
        End Function
        Friend Sub MaximizeWindow(ByVal window As IWindow)
            window.Maximize()
        End Sub
        Friend Function GetNavigation(ByVal driver As IWebDriver) As INavigation
            Return driver.Navigate()
        End Function
        Friend Sub NavigateToUrl(ByVal navigation As INavigation, ByVal url As String)
            navigation.GoToUrl(url)
        End Sub
        Friend Function FindElementBy(ByVal driver As IWebDriver, ByVal by As By) As IWebElement
            ' Returns the first match and throws NoSuchElementException when nothing matches, so
            ' callers needing "absent" must catch it.
            Return driver.FindElement(by)
        End Function
        Friend Function ById(ByVal id As String) As By
            Return By.Id(id)
        End Function
        Friend Function ByCssSelector(ByVal selector As String) As By
            Return By.CssSelector(selector)
        End Function
        Friend Sub TypeText(ByVal element As IWebElement, ByVal text As String)
            ' SendKeys types after any text already in the element; it does not clear the field
            ' first.
            element.SendKeys(text)
        End Sub
        Friend Sub ClickElement(ByVal element As IWebElement)
            element.Click()
        End Sub
        Friend Function GetExceptionMessage(ByVal ex As Exception) As String
            Return ex.Message
        End Function
        Friend Function StartProcess(ByVal fileName As String) As Process
            ' A folder or document name opens in its associated program. The call can return
            ' Nothing when no new process is started.
            Return Process.Start(fileName)
        End Function
        Friend Function StartProcess(ByVal info As ProcessStartInfo) As Process
            Return Process.Start(info)
        End Function
        Friend Sub SetProcessFileName(ByVal info As ProcessStartInfo, ByVal fileName As String)
            info.FileName = fileName
        End Sub
        ''' <summary>
        ''' The running processes of that name. Under Mono another copy of a program is named after
        ''' the runtime (mono-sgen), so a Mono process whose command line runs name.exe counts as well.
        ''' </summary>
        Friend Function FindProcessesByName(ByVal name As String) As Process()
            ' Matches by exact process name first. On Windows, the /proc read below fails for
            ' every process, so only this list counts there.
            Dim found As New List(Of Process)(Process.GetProcessesByName(name))
            For Each p As Process In Process.GetProcesses()
                Try
                    ' /proc/<id>/cmdline holds the arguments separated by NUL characters. For
                    ' example, "mono\0/opt/app/normeTix.exe\0" splits into "mono",
                    ' "/opt/app/normeTix.exe" and "".
                    Dim args As String() = File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(ChrW(0))
                    ' A process qualifies only once, only if its program name starts with "mono",
                    ' and only if some argument's file name equals name & ".exe", ignoring case.
                    ' The calling process itself can match too.
                    If Not found.Exists(Function(q) q.Id = p.Id) AndAlso Path.GetFileName(args(0)).StartsWith("mono") AndAlso Array.Exists(args, Function(arg) String.Equals(Path.GetFileName(arg), name & ".exe", StringComparison.OrdinalIgnoreCase)) Then found.Add(p)
                Catch ex As Exception
                End Try
            Next
            Return found.ToArray()
        End Function
        Friend Function GetProcessName(ByVal p As Process) As String
            Return p.ProcessName
        End Function
        Friend Function GetCurrentProcessObject() As Process
            Return Process.GetCurrentProcess()
        End Function
#End Region

#Region "Rank checks and login"
        ''' <summary>Engines 1, 3 and 4 run the two existing loops with their own page marker and parse key.</summary>
        Friend Sub CheckEngineOneRanks(ByRef startIndex As Integer)
            ' startIndex is ByRef, so the loop's progress comes back to the caller. The two
            ' numbers select this engine's marker and parse key.
            ProcessRankings(startIndex, 33836, 2422)
        End Sub
        Friend Sub CheckEngineOneRanksAlt(ByRef startIndex As Integer)
            ProcessLines(startIndex, 33836, 2494)
        End Sub
        Friend Sub CheckEngineTwoRanks(ByRef startIndex As Integer)
            ' Engine two passes no ids, so the ProcessRankings and ProcessLines overloads decide
            ' its marker and key. Only engines one to three have an Alt variant.
            ProcessRankings(startIndex)
        End Sub
        Friend Sub CheckEngineTwoRanksAlt(ByRef startIndex As Integer)
            ProcessLines(startIndex)
        End Sub
        Friend Sub CheckEngineThreeRanks(ByRef startIndex As Integer)
            ProcessRankings(startIndex, 33996, 2526)
        End Sub
        Friend Sub CheckEngineThreeRanksAlt(ByRef startIndex As Integer)
            ProcessLines(startIndex, 33996, 2536)
        End Sub
        Friend Sub CheckEngineFourRanks(ByRef startIndex As Integer)
            ProcessRankings(startIndex, 34032, 2550)
        End Sub

        ''' <summary>The licence re-check: ValidateLicense's success code is table entry 1530.</summary>
        Friend Function VerifyLogin() As Boolean
            ' Converts the validation result to text and compares it with the table entry,
            ' case-sensitively.
            Return CStr(ConfigClient.ConfigLoader.ValidateLicense(AppSettings.BindingOptions.AccountName)) = ResolveFromIndex(1530)
        End Function
        Friend Function CheckLogin() As Boolean
            Return VerifyLogin()
        End Function

        Friend Function GetRankTitle(ByVal key As String, ByVal link As String, ByVal searchType As String) As String
            ' link and searchType are not read, so FindRankIndex looks rows up by key alone.
            Return key
        End Function
        Friend Function FindRankIndex(ByVal key As String, ByVal link As String, ByVal searchType As String) As Integer
            Return FindRankRow(GetRankTitle(key, link, searchType))
        End Function

        ''' <summary>The summary row whose subitem 1 is title, else -1.</summary>
        Friend Function FindRankRow(ByVal title As String) As Integer
            ' Scans this form's own rankCountList in order and returns the first exact match. For
            ' example, "abc" does not match "ABC", and with duplicate titles the lower index wins.
            For i As Integer = 0 To rankCountList.Items.Count - 1
                ' Rows with fewer than two columns are skipped, so a row still being filled does
                ' not throw.
                If rankCountList.Items(i).SubItems.Count > 1 AndAlso rankCountList.Items(i).SubItems(1).Text = title Then Return i
            Next
            Return -1
        End Function
#End Region

#Region "Embedded browser"
        Friend Sub OpenUrlInBrowser(ByVal browser As Ellenor.ChromeWebBrowser, ByVal url As String)
            browser.Navigate(url)
        End Sub
        Friend Sub StopBrowser(ByVal browser As Ellenor.ChromeWebBrowser)
            browser.Stop()
        End Sub
        Friend Function GetPageSource(ByVal browser As Ellenor.ChromeWebBrowser) As String
            ' This overload is picked over the IWebDriver one by the argument's type.
            Return browser.GetPageSource()
        End Function
        Friend Sub RunBrowserScript(ByVal browser As Ellenor.ChromeWebBrowser, ByVal script As String)
            browser.ExecuteScript(script)
        End Sub
        Friend Function EvaluateBrowserScript(ByVal browser As Ellenor.ChromeWebBrowser, ByVal script As String) As Object
            Return browser.EvaluateScript(script)
        End Function
        Friend Sub SetBrowserScreenSize(ByVal browser As Ellenor.ChromeWebBrowser, ByVal width As Integer, ByVal height As Integer)
            browser.SetScreenSize(width, height)
        End Sub
        Friend Sub InitializeBrowser(ByVal browser As Ellenor.ChromeWebBrowser, ByVal settings As Ellenor.CSharpBrowserSettings)
            browser.Initialize(settings)
        End Sub
        Friend Sub AddBrowserNewWindowHandler(ByVal browser As Ellenor.ChromeWebBrowser, ByVal handler As Ellenor.NewWindowEventHandler)
            ' Each call adds another subscription, so calling it twice makes the handler run twice
            ' per event.
            AddHandler browser.NewWindow, handler
        End Sub
        Friend Sub AddBrowserDocumentCompletedHandler(ByVal browser As Ellenor.ChromeWebBrowser, ByVal handler As EventHandler)
            ' As with NewWindow, a repeated call stacks the same handler again.
            AddHandler browser.DocumentCompleted, handler
        End Sub
        Friend Function GetNewUrl(ByVal e As Ellenor.NewWindowEventArgs) As String
            Return e.NewUrl
        End Function
        Friend Function GetRequest(ByVal e As Ellenor.NewWindowEventArgs) As Object
            Return e.Request
        End Function
#End Region
    End Class
End Namespace
