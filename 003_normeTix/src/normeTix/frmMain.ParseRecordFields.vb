Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports mshtml
Imports System.Web
Imports System.Security.Cryptography
Imports OpenQA.Selenium
Imports OpenQA.Selenium.PhantomJS

Namespace normeTix
Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Splits one result block into six fields using the rules of the site named by siteKey. The
    ''' result always has six elements. An unmatched siteKey returns six empty strings, since every
    ''' field starts as "".
    ''' </summary>
    Private Function ParseRecordFields(content As String, siteKey As String) As String()
        ' Upper bound 5 gives six slots, indexes 0 to 5, in the order filled at the end.
        Dim fields(5) As String
        Dim linkUrl As String = ""
        Dim displayUrl As String = ""
        Dim titleText As String = ""
        Dim descText As String = ""
        Dim extraText As String = ""
        Dim targetUrl As String = ""

        Select Case siteKey
            Case CStr(ResolveFromIndex(2422))
                linkUrl = HttpUtility.UrlDecode(GetBetween(content, CStr(ResolveFromIndex(2558)), CStr(ResolveFromIndex(2590)), ""))
                displayUrl = Replace(Replace(GetDomain("", linkUrl, CStr(ResolveFromIndex(2422))), CStr(ResolveFromIndex(2596)), ""), CStr(ResolveFromIndex(2616)), "")
                ' VB string equality treats Nothing as "", so this test also covers a missing
                ' value. Both sides of Or are evaluated, and neither can throw here.
                If displayUrl Is Nothing Or displayUrl = "" Then
                    displayUrl = CStr(ResolveFromIndex(2634))
                End If
                titleText = GetBetween(content, CStr(ResolveFromIndex(2640)), CStr(ResolveFromIndex(2652)), "")
                ' The start and end markers are put back around the extracted text, so
                ' TransformText gets the fragment as it appeared in the page.
                titleText = TransformText(CStr(ResolveFromIndex(2640)) & titleText & CStr(ResolveFromIndex(2652)))
                If titleText Is Nothing Or titleText = "" Then
                    titleText = CStr(ResolveFromIndex(2634))
                End If
                descText = GetBetween(content, CStr(ResolveFromIndex(2666)), CStr(ResolveFromIndex(2676)), "")
                descText = TransformText(CStr(ResolveFromIndex(2666)) & descText & CStr(ResolveFromIndex(2676)))
                If descText Is Nothing Or descText = "" Then
                    descText = CStr(ResolveFromIndex(2634))
                End If
                extraText = GetBetween(content, CStr(ResolveFromIndex(2688)), CStr(ResolveFromIndex(2740)), "")
                ' Unlike the title, the extra text goes to TransformText without its surrounding
                ' markers.
                extraText = TransformText(extraText)
                If extraText Is Nothing Or extraText = "" Then
                    extraText = CStr(ResolveFromIndex(2634))
                End If
                targetUrl = GetBetween(content, CStr(ResolveFromIndex(2758)), CStr(ResolveFromIndex(2834)), "")
                If targetUrl Is Nothing Or targetUrl = "" Then
                    targetUrl = CStr(ResolveFromIndex(2634))
                End If

            Case CStr(ResolveFromIndex(2494))
                titleText = GetBetween(content, CStr(ResolveFromIndex(2640)), CStr(ResolveFromIndex(2652)), "")
                ' The link sits inside the raw title block. It has to be read before the next line
                ' replaces titleText with transformed text.
                linkUrl = HttpUtility.UrlDecode(GetBetween(titleText, CStr(ResolveFromIndex(2842)), CStr(ResolveFromIndex(2590)), ""))
                titleText = TransformText(CStr(ResolveFromIndex(2640)) & titleText & CStr(ResolveFromIndex(2652)))
                If titleText Is Nothing Or titleText = "" Then
                    titleText = CStr(ResolveFromIndex(2634))
                End If
                extraText = GetBetween(content, CStr(ResolveFromIndex(2876)), CStr(ResolveFromIndex(2740)), "")
                extraText = TransformText(extraText)
                If extraText Is Nothing Or extraText = "" Then
                    extraText = CStr(ResolveFromIndex(2634))
                End If
                descText = GetBetween(content, CStr(ResolveFromIndex(2922)), CStr(ResolveFromIndex(2876)), "")
                descText = TransformText(CStr(ResolveFromIndex(2922)) & descText & CStr(ResolveFromIndex(2876)))
                If descText Is Nothing Or descText = "" Then
                    descText = CStr(ResolveFromIndex(2634))
                End If
                ' This depends on linkUrl, which was set from the title block above.
                displayUrl = Replace(Replace(GetDomain("", linkUrl, CStr(ResolveFromIndex(2422))), CStr(ResolveFromIndex(2596)), ""), CStr(ResolveFromIndex(2616)), "")
                If displayUrl Is Nothing Or displayUrl = "" Then
                    displayUrl = CStr(ResolveFromIndex(2634))
                End If
                targetUrl = GetBetween(content, CStr(ResolveFromIndex(2986)), CStr(ResolveFromIndex(2590)), "")
                If targetUrl Is Nothing Or targetUrl = "" Then
                    targetUrl = CStr(ResolveFromIndex(2634))
                End If

            Case CStr(ResolveFromIndex(2506))
                titleText = GetBetween(content, CStr(ResolveFromIndex(2640)), CStr(ResolveFromIndex(2652)), "")
                ' The title is narrowed twice: first to the title block, then to the inner markers
                ' inside it.
                titleText = GetBetween(titleText, CStr(ResolveFromIndex(3068)), CStr(ResolveFromIndex(3078)), "")
                titleText = TransformText(CStr(ResolveFromIndex(3068)) & titleText & CStr(ResolveFromIndex(3078)))
                If titleText Is Nothing Or titleText = "" Then
                    titleText = CStr(ResolveFromIndex(2634))
                End If
                descText = GetBetween(content, CStr(ResolveFromIndex(2666)), CStr(ResolveFromIndex(2676)), "")
                descText = TransformText(CStr(ResolveFromIndex(2666)) & descText & CStr(ResolveFromIndex(2676)))
                If descText Is Nothing Or descText = "" Then
                    descText = CStr(ResolveFromIndex(2634))
                End If
                If InStr(content, CStr(ResolveFromIndex(3090))) > 0 Then
                    extraText = GetBetween(content, CStr(ResolveFromIndex(3090)), CStr(ResolveFromIndex(3118)), "")
                Else
                    extraText = GetBetween(content, CStr(ResolveFromIndex(3124)), CStr(ResolveFromIndex(3170)), "")
                    If extraText Is Nothing Then
                        extraText = ""
                    End If
                    ' The suffix is appended only to a non-empty detail. An absent detail stays
                    ' empty and gets the fallback below.
                    If extraText <> "" Then
                        extraText = extraText & CStr(ResolveFromIndex(3194))
                    End If
                    ' These removals run before TransformText, so they match the raw page text.
                    extraText = extraText.Replace(CStr(ResolveFromIndex(3200)), "")
                    extraText = extraText.Replace(CStr(ResolveFromIndex(3212)), "")
                    extraText = extraText.Replace(CStr(ResolveFromIndex(3224)), "")
                    extraText = TransformText(extraText)
                End If
                If extraText Is Nothing Or extraText = "" Then
                    extraText = CStr(ResolveFromIndex(2634))
                End If
                targetUrl = GetBetween(content, CStr(ResolveFromIndex(3236)), CStr(ResolveFromIndex(2590)), "")
                ' A fixed prefix is added to a found address before URL-decoding. The replacement
                ' then runs on the decoded text. A missing address gets the fallback below.
                If targetUrl <> "" Then targetUrl = Replace(HttpUtility.UrlDecode(CStr(ResolveFromIndex(3298)) & targetUrl), CStr(ResolveFromIndex(3340)), CStr(ResolveFromIndex(3354)))
                If targetUrl Is Nothing Or targetUrl = "" Then
                    targetUrl = CStr(ResolveFromIndex(2634))
                End If
                ' This site supplies no link or shown domain, so both take the fallback value.
                linkUrl = CStr(ResolveFromIndex(2634))
                displayUrl = CStr(ResolveFromIndex(2634))

            Case CStr(ResolveFromIndex(2514))
                titleText = GetBetween(content, CStr(ResolveFromIndex(2640)), CStr(ResolveFromIndex(2652)), "")
                ' VB Split always returns at least one element, even for empty input. That keeps
                ' titleParts(0) valid.
                Dim titleParts() As String = Split(GetBetween(titleText, CStr(ResolveFromIndex(3068)), CStr(ResolveFromIndex(3078)), CStr(ResolveFromIndex(3360))), CStr(ResolveFromIndex(3360)))
                titleText = TransformText(CStr(ResolveFromIndex(3068)) & titleParts(0) & CStr(ResolveFromIndex(3078)))
                If titleText Is Nothing Or titleText = "" Then
                    titleText = CStr(ResolveFromIndex(2634))
                End If
                ' The first layout is preferred. If neither marker is found, descText stays "" and
                ' gets the fallback below.
                If InStr(content, CStr(ResolveFromIndex(3368))) > 0 Then
                    descText = GetBetween(content, CStr(ResolveFromIndex(3368)), CStr(ResolveFromIndex(3408)), "")
                    descText = TransformText(CStr(ResolveFromIndex(3368)) & descText & CStr(ResolveFromIndex(3408)))
                ElseIf InStr(content, CStr(ResolveFromIndex(3424))) > 0 Then
                    descText = GetBetween(content, CStr(ResolveFromIndex(3424)), CStr(ResolveFromIndex(3078)), "")
                    descText = TransformText(CStr(ResolveFromIndex(3424)) & descText & CStr(ResolveFromIndex(3078)))
                End If
                If descText Is Nothing Or descText = "" Then
                    descText = CStr(ResolveFromIndex(2634))
                End If
                If InStr(content, CStr(ResolveFromIndex(3460))) > 0 Then
                    extraText = GetBetween(content, CStr(ResolveFromIndex(3460)), CStr(ResolveFromIndex(3476)), "")
                    extraText = TransformText(extraText)
                    ' The start marker is prefixed so the search always has a starting point. This
                    ' keeps the transformed text from its beginning up to the first end marker.
                    extraText = GetBetween(CStr(ResolveFromIndex(3494)) & extraText, CStr(ResolveFromIndex(3494)), CStr(ResolveFromIndex(1556)), "")
                Else
                    extraText = GetBetween(content, CStr(ResolveFromIndex(3510)), CStr(ResolveFromIndex(3078)), "")
                    extraText = TransformText(CStr(ResolveFromIndex(3510)) & extraText & CStr(ResolveFromIndex(3078)))
                    extraText = GetBetween(CStr(ResolveFromIndex(3494)) & extraText, CStr(ResolveFromIndex(3494)), CStr(ResolveFromIndex(1556)), "")
                End If
                If extraText Is Nothing Or extraText = "" Then
                    extraText = CStr(ResolveFromIndex(2634))
                End If
                ' The two layouts differ only in the start marker. Both decode and apply the same
                ' replacement.
                If InStr(content, CStr(ResolveFromIndex(3544))) > 0 Then
                    targetUrl = GetBetween(content, CStr(ResolveFromIndex(3544)), CStr(ResolveFromIndex(2590)), "")
                    targetUrl = Replace(HttpUtility.UrlDecode(targetUrl), CStr(ResolveFromIndex(3340)), CStr(ResolveFromIndex(3354)))
                Else
                    targetUrl = GetBetween(content, CStr(ResolveFromIndex(3570)), CStr(ResolveFromIndex(2590)), "")
                    targetUrl = Replace(HttpUtility.UrlDecode(targetUrl), CStr(ResolveFromIndex(3340)), CStr(ResolveFromIndex(3354)))
                End If
                If targetUrl Is Nothing Or targetUrl = "" Then
                    targetUrl = CStr(ResolveFromIndex(2634))
                End If
                linkUrl = CStr(ResolveFromIndex(2634))
                displayUrl = CStr(ResolveFromIndex(2634))

            Case CStr(ResolveFromIndex(2526))
                ' The title and description come from the same split. Part 0 is the title and part
                ' 1 the description; a block without the separator has no description.
                Dim textParts() As String = Split(GetBetween(content, CStr(ResolveFromIndex(3628)), CStr(ResolveFromIndex(3078)), CStr(ResolveFromIndex(3636))), CStr(ResolveFromIndex(3636)))
                titleText = TransformText(CStr(ResolveFromIndex(3628)) & textParts(0) & CStr(ResolveFromIndex(3078)))
                If titleText Is Nothing Or titleText = "" Then
                    titleText = CStr(ResolveFromIndex(2634))
                End If
                descText = TransformText(CStr(ResolveFromIndex(3628)) & If(textParts.Length > 1, textParts(1), "") & CStr(ResolveFromIndex(3078)))
                If descText Is Nothing Or descText = "" Then
                    descText = CStr(ResolveFromIndex(2634))
                End If
                extraText = GetBetween(content, CStr(ResolveFromIndex(3650)), CStr(ResolveFromIndex(3078)), "")
                extraText = TransformText(CStr(ResolveFromIndex(3650)) & extraText & CStr(ResolveFromIndex(3078)))
                If extraText Is Nothing Or extraText = "" Then
                    extraText = CStr(ResolveFromIndex(2634))
                End If
                ' The target is taken from the rebuilt title fragment. linkUrl and displayUrl
                ' below are derived from it, so they must come after this line.
                targetUrl = Replace(GetBetween(CStr(ResolveFromIndex(3628)) & textParts(0) & CStr(ResolveFromIndex(3078)), CStr(ResolveFromIndex(3706)), CStr(ResolveFromIndex(2590)), ""), CStr(ResolveFromIndex(3340)), CStr(ResolveFromIndex(3354)))
                linkUrl = DownloadText(targetUrl)
                displayUrl = ExtractSection(linkUrl)
                If descText Is Nothing Or descText = "" Then
                    descText = CStr(ResolveFromIndex(2634))
                End If

            Case CStr(ResolveFromIndex(2536))
                linkUrl = GetBetween(content, CStr(ResolveFromIndex(3728)), CStr(ResolveFromIndex(2590)), "")
                Dim lineParts() As String = Split(GetBetween(content, CStr(ResolveFromIndex(3628)), CStr(ResolveFromIndex(3078)), CStr(ResolveFromIndex(3636))), CStr(ResolveFromIndex(3636)))
                titleText = TransformText(CStr(ResolveFromIndex(3628)) & lineParts(0) & CStr(ResolveFromIndex(3078)))
                If titleText Is Nothing Or titleText = "" Then
                    titleText = CStr(ResolveFromIndex(2634))
                End If
                descText = GetBetween(content, CStr(ResolveFromIndex(3754)), CStr(ResolveFromIndex(3078)), "")
                descText = TransformText(CStr(ResolveFromIndex(3754)) & descText & CStr(ResolveFromIndex(3078)))
                If descText Is Nothing Or descText = "" Then
                    descText = CStr(ResolveFromIndex(2634))
                End If
                extraText = GetBetween(content, CStr(ResolveFromIndex(3460)), CStr(ResolveFromIndex(3476)), "")
                extraText = TransformText(CStr(ResolveFromIndex(3460)) & extraText & CStr(ResolveFromIndex(3476)))
                extraText = Replace(extraText, CStr(ResolveFromIndex(3802)), "")
                ' This removes today's date in the given format. A page rendered before midnight
                ' but parsed after it keeps its date, because Now has moved on.
                extraText = Replace(extraText, Format(Now, CStr(ResolveFromIndex(3812))), "")
                If extraText Is Nothing Or extraText = "" Then
                    extraText = CStr(ResolveFromIndex(2634))
                End If
                ' This is a two-step narrowing: first to the block up to marker 3194, then to the
                ' address inside that block.
                targetUrl = GetBetween(content, CStr(ResolveFromIndex(3836)), CStr(ResolveFromIndex(3194)), "")
                targetUrl = GetBetween(targetUrl, CStr(ResolveFromIndex(3900)), CStr(ResolveFromIndex(2590)), "")
                If targetUrl Is Nothing Or targetUrl = "" Then
                    targetUrl = CStr(ResolveFromIndex(2634))
                End If
                ' The shown domain comes from linkUrl, which was set at the start of this branch.
                displayUrl = ExtractSection(linkUrl)
                If descText Is Nothing Or descText = "" Then
                    descText = CStr(ResolveFromIndex(2634))
                End If

            Case CStr(ResolveFromIndex(2550))
                ' Only the part before the separator is kept as the link. Split gives at least one
                ' element, so urlParts(0) exists.
                Dim urlParts() As String = Split(GetBetween(content, CStr(ResolveFromIndex(3916)), CStr(ResolveFromIndex(2590)), CStr(ResolveFromIndex(3940))), CStr(ResolveFromIndex(3940)))
                linkUrl = urlParts(0)
                If linkUrl Is Nothing Or linkUrl = "" Then
                    linkUrl = CStr(ResolveFromIndex(2634))
                End If
                ' Either start marker may open the title. Both are rewrapped with the same marker,
                ' so TransformText sees one shape.
                If InStr(content, CStr(ResolveFromIndex(3952))) > 0 Then
                    titleText = GetBetween(content, CStr(ResolveFromIndex(3952)), CStr(ResolveFromIndex(2740)), "")
                    titleText = TransformText(CStr(ResolveFromIndex(4004)) & titleText & CStr(ResolveFromIndex(2740)))
                Else
                    titleText = GetBetween(content, CStr(ResolveFromIndex(4020)), CStr(ResolveFromIndex(2740)), "")
                    titleText = TransformText(CStr(ResolveFromIndex(4004)) & titleText & CStr(ResolveFromIndex(2740)))
                End If
                If titleText Is Nothing Or titleText = "" Then
                    titleText = CStr(ResolveFromIndex(2634))
                End If
                ' The fallback is applied before TransformText here. Text that transforms to empty
                ' is caught by the check further down.
                If InStr(content, CStr(ResolveFromIndex(4058))) > 0 Then
                    descText = GetBetween(content, CStr(ResolveFromIndex(4058)), CStr(ResolveFromIndex(3078)), "")
                    If descText Is Nothing Or descText = "" Then
                        descText = CStr(ResolveFromIndex(2634))
                    Else
                        descText = TransformText(CStr(ResolveFromIndex(3068)) & descText & CStr(ResolveFromIndex(3078)))
                    End If
                Else
                    descText = GetBetween(content, CStr(ResolveFromIndex(4096)), CStr(ResolveFromIndex(3408)), "")
                    If descText Is Nothing Or descText = "" Then
                        descText = CStr(ResolveFromIndex(2634))
                    Else
                        descText = TransformText(CStr(ResolveFromIndex(4148)) & descText & CStr(ResolveFromIndex(3408)))
                    End If
                End If
                ' The text is trimmed before wrapping. The removed substring is taken out of the
                ' wrapped text before the transform.
                extraText = Trim(GetBetween(content, CStr(ResolveFromIndex(4162)), CStr(ResolveFromIndex(3078)), ""))
                extraText = TransformText(Replace(CStr(ResolveFromIndex(3068)) & extraText & CStr(ResolveFromIndex(3078)), CStr(ResolveFromIndex(4208)), ""))
                If extraText Is Nothing Or extraText = "" Then
                    extraText = CStr(ResolveFromIndex(2634))
                End If
                displayUrl = ExtractSection(linkUrl)
                If descText Is Nothing Or descText = "" Then
                    descText = CStr(ResolveFromIndex(2634))
                End If
                ' This site supplies no target address.
                targetUrl = CStr(ResolveFromIndex(2634))
        End Select

        ' Callers read the fields by position: 0 link, 1 shown domain, 2 title, 3 description, 4
        ' extra detail, 5 target address. Keep this order.
        fields(0) = linkUrl
        fields(1) = displayUrl
        fields(2) = titleText
        fields(3) = descText
        fields(4) = extraText
        fields(5) = targetUrl
        Return fields
    End Function

End Class
End Namespace
