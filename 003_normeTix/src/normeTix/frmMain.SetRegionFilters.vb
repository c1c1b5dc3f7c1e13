' Drives the primary browser session through clicks that set the device choice, then the province
' and an optional city, using the text of the form's combo boxes. Each pass reads the page, opens
' lists, waits, and clicks the matching entries.
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.PhantomJS
Imports System.Threading
Imports System.Runtime.CompilerServices

Namespace normeTix
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Retries until the filters are set and returns True, or returns False when the device list
    ''' has fewer than three entries. Any exception restarts the whole sequence from the page check,
    ''' up to ten times; then it returns False, as when an element never appears or the browser
    ''' session is closed.
    ''' </summary>
    Private Function SetRegionFilters() As Boolean
        ' Starts as False and is set only on a full pass or a short device list, so running out of
        ' retries returns False.
        Dim result As Boolean
        Dim retry As Integer = 0
        Do
            Try
                Dim html As String = _primaryDriver.PageSource
                Dim e As String
                ' The page text sought depends on the device selection; if it is already present,
                ' the device steps are skipped.
                If cmbDevice.Text = CStr(ResolveFromIndex(34288)) Then
                    e = CStr(ResolveFromIndex(34298))
                Else
                    e = CStr(ResolveFromIndex(34410))
                End If

                If InStr(html, e) = 0 Then
                    Dim z As System.Collections.ObjectModel.ReadOnlyCollection(Of IWebElement) = _primaryDriver.FindElements(By.ClassName(CStr(ResolveFromIndex(34950))))
                    ' With several matches the last is clicked; with none, index -1 throws and the
                    ' pass restarts.
                    If z.Count = 1 Then
                        z(0).Click()
                    Else
                        z(z.Count - 1).Click()
                    End If
                    ' Waits 800 ms so the opened list can render before it is searched.
                    Thread.Sleep(800)

                    Dim aa As System.Collections.ObjectModel.ReadOnlyCollection(Of IWebElement) = _primaryDriver.FindElements(By.ClassName(CStr(ResolveFromIndex(35012))))
                    ' Fewer than three entries ends the function at once, without retrying.
                    If aa.Count >= 3 Then
                        ' Clicks entry 2 for one device choice and entry 1 otherwise; entry 0 is
                        ' never chosen.
                        If cmbDevice.Text = CStr(ResolveFromIndex(2442)) Then
                            aa(2).Click()
                        Else
                            aa(1).Click()
                        End If
                    Else
                        result = False
                        Exit Do
                    End If
                End If

                Dim o As System.Collections.ObjectModel.ReadOnlyCollection(Of IWebElement) = _primaryDriver.FindElements(By.ClassName(CStr(ResolveFromIndex(35074))))
                If o.Count = 1 Then
                    o(0).Click()
                Else
                    o(o.Count - 1).Click()
                End If
                Thread.Sleep(800)

                ' The selector wraps the province text between two fixed fragments; if nothing
                ' matches, FindElement throws and the pass restarts.
                Dim s As IWebElement = _primaryDriver.FindElement(By.CssSelector(CStr(ResolveFromIndex(35124)) & cmbPro.Text & CStr(ResolveFromIndex(35148))))
                s.Click()

                ' An empty city skips the city click.
                If cmbCity.Text <> "" Then
                    Thread.Sleep(800)
                    Dim ag As IWebElement = _primaryDriver.FindElement(By.CssSelector(CStr(ResolveFromIndex(35124)) & cmbCity.Text & CStr(ResolveFromIndex(35148))))
                    ag.Click()
                End If

                result = True
                Exit Do
            Catch ex As Exception
                ' The first pass plus ten restarts makes eleven passes at most.
                If retry >= 10 Then Exit Do
                retry += 1
            End Try
        Loop
        Return result
    End Function

End Class
End Namespace
