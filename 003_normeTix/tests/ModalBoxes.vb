Imports System.Reflection

''' <summary>
''' Answers the modal boxes (MsgBox, InputBox, dialogs) that a test's action opens, so none is left waiting.
''' </summary>
Module ModalBoxes
    ''' <summary>Runs the action; each modal form it opens is handed to answer (default: closed). Returns the message texts.</summary>
    Function Answer(ByVal action As Action, Optional ByVal answerBox As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer() With {.Interval = 30}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.Modal AndAlso f.Visible Then
                                           Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           texts.Add(If(field Is Nothing, f.Text, CStr(field.GetValue(f))))
                                           If answerBox Is Nothing Then f.Close() Else answerBox(f)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>Answers a message box Yes.</summary>
    Sub Yes(ByVal f As Form)
        f.DialogResult = DialogResult.Yes
    End Sub
End Module
