Namespace normeTix
    ''' <summary>
    ''' The one-line helpers that frmMain and frmSetTask share.
    ''' </summary>
    Module FormHelpers
        Friend Sub AddComboItem(ByVal items As ComboBox.ObjectCollection, ByVal item As Object)
            items.Add(item)
        End Sub

        ''' <summary>
        ''' Returns the combo box's live Items collection, so adding or clearing through it changes
        ''' the box directly.
        ''' </summary>
        Friend Function GetComboItems(ByVal box As ComboBox) As ComboBox.ObjectCollection
            Return box.Items
        End Function

        Friend Sub ClearComboItems(ByVal items As ComboBox.ObjectCollection)
            items.Clear()
        End Sub

        Friend Sub SetControlEnabled(ByVal c As Control, ByVal enabled As Boolean)
            c.Enabled = enabled
        End Sub

        ''' <summary>
        ''' This is the edit text, which can differ from the selected item; CheckRankings compares
        ''' it with "" to spot a blank province or city.
        ''' </summary>
        Friend Function GetComboText(ByVal box As ComboBox) As String
            Return box.Text
        End Function

        ''' <summary>The INI write (section, key, value, path).</summary>
        Friend Sub WriteIni(ByVal section As String, ByVal key As String, ByVal value As String, ByVal path As String)
            ' frmMain passes AppSettings.BindingOptions.ConfigFilePath as the path, so settings
            ' land in the INI file beside the program.
            IniFileInterop.IniFileNative.WriteIni(section, key, value, path)
        End Sub

        ''' <summary>The Object equality compare (a, b, textCompare).</summary>
        Friend Function CompareValues(ByVal a As Object, ByVal b As Object, ByVal textCompare As Boolean) As Object
            ' With textCompare True, strings compare as under Option Compare Text; the result
            ' comes back as Object, not Boolean.
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectEqual(a, b, textCompare)
        End Function
    End Module
End Namespace
