' Holds TransformText, which takes a text and returns it with a series of delimited spans and
' fixed strings deleted. The method runs a fixed sequence of passes: each pass collects the inner
' texts found between a start marker and an end marker, removes each marker-wrapped occurrence,
' then usually deletes two or three standalone strings. Every marker and string comes from
' ResolveFromIndex, and each pass works on the output of the one before, so the order of passes
' decides what later passes can still find. After the passes the text is trimmed and two
' substitutions that replace rather than delete finish the result.
Namespace normeTix
    Partial Public Class frmMain
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The source string is never modified; all work happens on the local copy html, which is
        ''' reassigned after every ReplaceText call and returned at the end.
        ''' </summary>
        Private Function TransformText(ByVal source As String) As String
            Dim html As String
            Dim tmpStr As String()
            Dim i As Integer
            html = source

            ' ExtractBetween receives the start marker, the end marker and a separator, and its
            ' result is split on that same separator, so tmpStr holds one inner text per element;
            ' the same separator, ResolveFromIndex(3360), is used by every pass.
            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(2640), ResolveFromIndex(3194), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            ' The guard keeps the loop from running when the split yields no elements.
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    ' The inner text is rewrapped with the same start and end markers, so only the
                    ' full delimited span is deleted. The arguments 1, -1 and CompareMethod.Binary
                    ' follow the shape of Visual Basic's Replace: search from the first character,
                    ' no limit on count, case-sensitive match. A duplicate inner text therefore
                    ' finds nothing the second time, and an empty one deletes each start marker
                    ' directly followed by the end marker.
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(2640), tmpStr(i), ResolveFromIndex(3194)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            ' These two deletions run after the span removal, so they only touch fragments the
            ' span loop left behind.
            html = ReplaceText(html, ResolveFromIndex(4216), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(2652), "", 1, -1, CompareMethod.Binary)

            ' tmpStr is reused; it is recomputed from the already reduced html, so spans removed
            ' by the first pass cannot be matched here.
            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4228), ResolveFromIndex(3194), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4228), tmpStr(i), ResolveFromIndex(3194)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            html = ReplaceText(html, ResolveFromIndex(4240), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(4252), "", 1, -1, CompareMethod.Binary)

            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(2666), ResolveFromIndex(3194), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(2666), tmpStr(i), ResolveFromIndex(3194)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            html = ReplaceText(html, ResolveFromIndex(4266), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(2676), "", 1, -1, CompareMethod.Binary)

            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4276), ResolveFromIndex(3194), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4276), tmpStr(i), ResolveFromIndex(3194)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            html = ReplaceText(html, ResolveFromIndex(4292), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(4308), "", 1, -1, CompareMethod.Binary)

            ' ResolveFromIndex(3194) is the closing marker for most passes, including this one;
            ' changing its value changes what all of them match.
            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4148), ResolveFromIndex(3194), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4148), tmpStr(i), ResolveFromIndex(3194)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            html = ReplaceText(html, ResolveFromIndex(4326), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(3408), "", 1, -1, CompareMethod.Binary)

            ' This pass uses its own closing marker, ResolveFromIndex(4356), instead of the shared
            ' one.
            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4340), ResolveFromIndex(4356), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4340), tmpStr(i), ResolveFromIndex(4356)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            ' Here the start and end markers themselves are deleted afterwards, so any unpaired
            ' marker the span loop could not match is also removed.
            html = ReplaceText(html, ResolveFromIndex(4340), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(4356), "", 1, -1, CompareMethod.Binary)

            ' No standalone deletions follow this pass; the next pass starts directly on its
            ' output.
            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4376), ResolveFromIndex(3194), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4376), tmpStr(i), ResolveFromIndex(3194)), "", 1, -1, CompareMethod.Binary)
                Next
            End If

            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(3068), ResolveFromIndex(2834), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(3068), tmpStr(i), ResolveFromIndex(2834)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            html = ReplaceText(html, ResolveFromIndex(4390), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(3078), "", 1, -1, CompareMethod.Binary)

            ' The closing marker of this pass, ResolveFromIndex(4418), is deleted on its own at
            ' the end of the pass, clearing copies left without a matching start.
            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4400), ResolveFromIndex(4418), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4400), tmpStr(i), ResolveFromIndex(4418)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            html = ReplaceText(html, ResolveFromIndex(4440), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(4418), "", 1, -1, CompareMethod.Binary)

            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4004), ResolveFromIndex(3194), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4004), tmpStr(i), ResolveFromIndex(3194)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            ' Three standalone deletions follow this pass instead of the usual two.
            html = ReplaceText(html, ResolveFromIndex(4460), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(2740), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(4476), "", 1, -1, CompareMethod.Binary)

            ' Another pass with its own closing marker, ResolveFromIndex(4546).
            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4534), ResolveFromIndex(4546), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4534), tmpStr(i), ResolveFromIndex(4546)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            html = ReplaceText(html, ResolveFromIndex(3460), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(3476), "", 1, -1, CompareMethod.Binary)

            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4556), ResolveFromIndex(3194), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4556), tmpStr(i), ResolveFromIndex(3194)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            html = ReplaceText(html, ResolveFromIndex(4566), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(4576), "", 1, -1, CompareMethod.Binary)

            tmpStr = SplitText(ExtractBetween(html, ResolveFromIndex(4588), ResolveFromIndex(3194), ResolveFromIndex(3360)), ResolveFromIndex(3360), -1, CompareMethod.Binary)
            If tmpStr.Length > 0 Then
                For i = 0 To tmpStr.Length - 1
                    ProcessEvents()
                    html = ReplaceText(html, ConcatThreeStrings(ResolveFromIndex(4588), tmpStr(i), ResolveFromIndex(3194)), "", 1, -1, CompareMethod.Binary)
                Next
            End If
            ' Four deletions close the last pass; since no span pass comes after them, anything
            ' they expose stays in the result.
            html = ReplaceText(html, ResolveFromIndex(4598), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(4608), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(4620), "", 1, -1, CompareMethod.Binary)
            html = ReplaceText(html, ResolveFromIndex(4626), "", 1, -1, CompareMethod.Binary)

            ' Trimming happens after all deletions, so whitespace uncovered by removed text at
            ' either end is dropped too.
            html = TrimText(html)
            ' From here on, matches are replaced with a string rather than deleted.
            html = ReplaceText(html, ResolveFromIndex(4632), ResolveFromIndex(4644), 1, -1, CompareMethod.Binary)
            ' This inserts ResolveFromIndex(3194), the shared closing marker, after every span
            ' pass has run; moving this line earlier would let a later pass delete or match the
            ' inserted text.
            html = ReplaceText(html, ResolveFromIndex(4650), ResolveFromIndex(3194), 1, -1, CompareMethod.Binary)
            Return html
        End Function

    End Class
End Namespace
