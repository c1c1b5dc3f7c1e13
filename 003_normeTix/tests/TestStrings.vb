<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Writes the tests' own normeTix.strings (invented values) beside the program before the first lookup.
''' </summary>
Module TestStrings
    ''' <summary>The back-end browser's page (RankCheckTests writes it).</summary>
    Friend ReadOnly BackEndPage As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(TestStrings).Assembly.Location), "back-end.html")
    Private ReadOnly Entries As String() = {
        "60192" & vbTab & "k3y!",
        "44694" & vbTab & "Software\\normeTixTests\\[task]", ' TaskTests
        "44830" & vbTab & "Software\\normeTixTests\\[task]", ' TaskTests
        "41728" & vbTab & "Software\\normeTixTests\\[task]", ' TaskTests
        "44780" & vbTab & "[tasks]", ' TaskTests
        "44922" & vbTab & "[range]", ' TaskTests
        "41798" & vbTab & "[groups]", ' TaskTests
        "44820" & vbTab & "[row]", ' TaskTests
        "44948" & vbTab & "[-]", ' TaskTests
        "44938" & vbTab & "1[-]1", ' TaskTests
        "3940" & vbTab & "[;]", ' TaskTests
        "1164" & vbTab & "[S]", ' TaskTests
        "45082" & vbTab & "[jg]", ' TaskTests
        "45094" & vbTab & "5", ' TaskTests
        "41810" & vbTab & "[grp]", ' TaskTests
        "45072" & vbTab & "[nocity]", ' TaskTests
        "2634" & vbTab & "[all]", ' TaskTests
        "2550" & vbTab & "[E4]", ' TaskTests
        "2442" & vbTab & "[M]", ' TaskTests
        "34288" & vbTab & "[PC]", ' TaskTests
        "29504" & vbTab & "[P1]", ' TaskTests
        "2462" & vbTab & "[P0]", ' TaskTests
        "57174" & vbTab & "c1[,]c2[,]c3", ' TaskTests
        "4626" & vbTab & "[,]", ' TaskTests
        "4690" & vbTab & "city", ' TaskTests
        "49580" & vbTab & "name", ' TaskTests
        "49600" & vbTab & "value", ' TaskTests
        "49614" & vbTab & "extra", ' TaskTests
        "59584" & vbTab & "[choose]", ' TaskTests
        "59654" & vbTab & "[past]", ' TaskTests
        "59672" & vbTab & "[from>to]", ' TaskTests
        "60368" & vbTab & "[noreply]", ' LoginTests
        "44040" & vbTab & "[limit]", ' LoginTests
        "1144" & vbTab & "[acct]", ' LoginTests
        "1156" & vbTab & "[pw]", ' LoginTests
        "44074" & vbTab & "[/limit]", ' LoginTests
        "39606" & vbTab & "[empty]", ' ReportTests
        "40290" & vbTab & "Software\\normeTixTests\\[report]", ' ReportTests
        "40374" & vbTab & "[out]", ' ReportTests
        "40384" & vbTab & "\\", ' ReportTests
        "40390" & vbTab & "[T]", ' ReportTests
        "39648" & vbTab & "Excel.Application", ' ReportTests: the Excel stand-in's ProgId and member names
        "39686" & vbTab & "Workbooks", ' ReportTests
        "39708" & vbTab & "Add", ' ReportTests
        "39718" & vbTab & "Worksheets", ' ReportTests
        "39734" & vbTab & "Sheets", ' ReportTests
        "39758" & vbTab & "Name", ' ReportTests
        "39784" & vbTab & "Cells", ' ReportTests
        "39798" & vbTab & "Font", ' ReportTests
        "39810" & vbTab & "Bold", ' ReportTests
        "39822" & vbTab & "HorizontalAlignment", ' ReportTests
        "39864" & vbTab & "Size", ' ReportTests
        "39876" & vbTab & "Range", ' ReportTests
        "39904" & vbTab & "MergeCells", ' ReportTests
        "40082" & vbTab & "Resize", ' ReportTests
        "40098" & vbTab & "Value", ' ReportTests
        "40214" & vbTab & "EntireColumn", ' ReportTests
        "40242" & vbTab & "AutoFit", ' ReportTests
        "40260" & vbTab & "Count", ' ReportTests
        "40274" & vbTab & "Delete", ' ReportTests
        "40468" & vbTab & "SaveAs", ' ReportTests
        "40484" & vbTab & "Close", ' ReportTests
        "40498" & vbTab & "Quit", ' ReportTests
        "39890" & vbTab & "B1:C1", ' ReportTests
        "39938" & vbTab & "D1:E1", ' ReportTests
        "39962" & vbTab & "F1:G1", ' ReportTests
        "39986" & vbTab & "H1:I1", ' ReportTests
        "40010" & vbTab & "J1:K1", ' ReportTests
        "40034" & vbTab & "A1:A2", ' ReportTests
        "40074" & vbTab & "A3", ' ReportTests
        "40124" & vbTab & "A2", ' ReportTests
        "39770" & vbTab & "[s1]", ' ReportTests
        "40112" & vbTab & "[s2]", ' ReportTests
        "40132" & vbTab & "[s3]", ' ReportTests
        "40148" & vbTab & "[s4]", ' ReportTests
        "39928" & vbTab & "[h1]", ' ReportTests
        "39952" & vbTab & "[h2]", ' ReportTests
        "39976" & vbTab & "[h4]", ' ReportTests
        "40058" & vbTab & "[a]", ' ReportTests
        "40066" & vbTab & "[b]", ' ReportTests
        "40160" & vbTab & "[caption]", ' ReportTests
        "40434" & vbTab & "_", ' ReportTests
        "39200" & vbTab & "-", ' ReportTests
        "40456" & vbTab & ".xml", ' ReportTests
        "35670" & vbTab & "SubItems", ' ReportTests: the statistics' late-bound ListViewItem members
        "35690" & vbTab & "Add", ' ReportTests
        "35700" & vbTab & "Text", ' ReportTests
        "1180" & vbTab & "0", ' ReportTests
        "35768" & vbTab & "\[rank1].txt", ' ReportTests
        "35732" & vbTab & "\[rank2].txt", ' ReportTests
        "43590" & vbTab & "\[r1].txt", ' ReportTests
        "43614" & vbTab & "\[r2].txt", ' ReportTests
        "43566" & vbTab & "\[count].txt", ' ReportTests
        "43972" & vbTab & "\[nr].txt", ' ReportTests
        "43638" & vbTab & "[H1]", ' ReportTests
        "43772" & vbTab & "[H2]", ' ReportTests
        "43860" & vbTab & "[H3]", ' ReportTests
        "35726" & vbTab & "|", ' ReportTests
        "3360" & vbTab & "[R]", ' ReportTests
        "44010" & vbTab & "[fail]", ' ReportTests
        "40510" & vbTab & "[none]", ' ReportTests
        "2422" & vbTab & "[E1]", ' MainWindowTests
        "2506" & vbTab & "[E2]", ' MainWindowTests
        "2526" & vbTab & "[E3]", ' MainWindowTests
        "2410" & vbTab & "kEngine", ' MainWindowTests
        "2430" & vbTab & "kDevice", ' MainWindowTests
        "2454" & vbTab & "kPro", ' MainWindowTests
        "2470" & vbTab & "kCity", ' MainWindowTests
        "2478" & vbTab & "kFrom", ' MainWindowTests
        "43196" & vbTab & "[Q]", ' MainWindowTests
        "55702" & vbTab & "d1[,]d2", ' MainWindowTests
        "34278" & vbTab & "[start]", ' MainWindowTests
        "43546" & vbTab & "[device]", ' MainWindowTests
        "45280" & vbTab & "[dup]", ' MainWindowTests
        "45316" & vbTab & "[last]", ' MainWindowTests
        "34184" & vbTab & "\\[kw]", ' MainWindowTests
        "34196" & vbTab & ".txt", ' MainWindowTests
        "45190" & vbTab & "[new:", ' MainWindowTests
        "45208" & vbTab & "]", ' MainWindowTests
        "45228" & vbTab & "[G]", ' MainWindowTests
        "34208" & vbTab & "[N]", ' MainWindowTests
        "2374" & vbTab & "\\[cleanup].sh", ' MainWindowTests
        "33958" & vbTab & "[p2]", ' RankCheckTests
        "33836" & vbTab & "[p1]", ' RankCheckTests
        "34032" & vbTab & "[p4]", ' RankCheckTests
        "36022" & vbTab & "0", ' RankCheckTests
        "36366" & vbTab & "var kw = '", ' RankCheckTests
        "36458" & vbTab & "';", ' RankCheckTests
        "36532" & vbTab & "kw == 'none' ? '[nothing]' : kw == 'wait' ? '' : res", ' RankCheckTests
        "36918" & vbTab & "kw == 'none' ? '[nothing]' : kw == 'wait' ? '' : res", ' RankCheckTests
        "36640" & vbTab & "[captcha]", ' RankCheckTests
        "36736" & vbTab & "[A]", ' RankCheckTests
        "36818" & vbTab & "[/A]", ' RankCheckTests
        "37018" & vbTab & "[B]", ' RankCheckTests
        "37060" & vbTab & "[B]", ' RankCheckTests
        "35950" & vbTab & "[no page]", ' RankCheckTests
        "34932" & vbTab & "[stopped]", ' RankCheckTests
        "34602" & vbTab & "[login]", ' RankCheckTests
        "3090" & vbTab & "<x>", ' RankCheckTests
        "3118" & vbTab & "</x>", ' RankCheckTests
        "2494" & vbTab & "[E1m]", ' RankCheckTests
        "2558" & vbTab & "u=", ' RankCheckTests
        "2590" & vbTab & "'>", ' RankCheckTests
        "2596" & vbTab & "www.", ' RankCheckTests
        "2640" & vbTab & "<t", ' RankCheckTests
        "2652" & vbTab & "</t>", ' RankCheckTests
        "2666" & vbTab & "<d", ' RankCheckTests
        "2676" & vbTab & "</d>", ' RankCheckTests
        "2688" & vbTab & "<x1>", ' RankCheckTests
        "2740" & vbTab & "</x2>", ' RankCheckTests
        "2758" & vbTab & "<g>", ' RankCheckTests
        "2834" & vbTab & "</g>", ' RankCheckTests
        "2842" & vbTab & "href=", ' RankCheckTests
        "2876" & vbTab & "<x2>", ' RankCheckTests
        "3194" & vbTab & ">", ' RankCheckTests
        "4228" & vbTab & "<h", ' RankCheckTests
        "4276" & vbTab & "<m", ' RankCheckTests
        "4148" & vbTab & "<p5", ' RankCheckTests
        "4376" & vbTab & "<p7", ' RankCheckTests
        "4004" & vbTab & "<k", ' RankCheckTests
        "3628" & vbTab & "<h", ' RankCheckTests
        "3078" & vbTab & "</h>", ' RankCheckTests
        "3636" & vbTab & "[|]", ' RankCheckTests
        "3650" & vbTab & "<m", ' RankCheckTests
        "3706" & vbTab & "href='", ' RankCheckTests
        "3916" & vbTab & "url='", ' RankCheckTests
        "3952" & vbTab & "<k", ' RankCheckTests
        "42052" & vbTab & "does not exist", ' RankCheckTests
        "42140" & vbTab & "[update]", ' RankCheckTests
        "42236" & vbTab & "[nochrome]", ' RankCheckTests
        "41844" & vbTab & "--headless", ' RankCheckTests
        "41880" & vbTab & "--no-sandbox", ' RankCheckTests
        "41916" & vbTab & "--disable-gpu", ' RankCheckTests
        "41942" & vbTab & "--window-size=800,600", ' RankCheckTests
        "41996" & vbTab & New Uri(BackEndPage).AbsoluteUri, ' RankCheckTests
        "42372" & vbTab & "Software\\normeTixTests\\[promo]", ' RankCheckTests
        "42448" & vbTab & "[user]", ' RankCheckTests
        "42458" & vbTab & "[pw]", ' RankCheckTests
        "42468" & vbTab & "[ready]", ' RankCheckTests
        "42518" & vbTab & "acct", ' RankCheckTests
        "42538" & vbTab & "Software\\normeTixTests\\[promo]", ' RankCheckTests
        "42636" & vbTab & "[remember]", ' RankCheckTests
        "42656" & vbTab & "[yes]", ' RankCheckTests
        "42670" & vbTab & "[yes]", ' RankCheckTests
        "42682" & vbTab & "pass", ' RankCheckTests
        "34148" & vbTab & "[found]", ' RankCheckTests
        "34298" & vbTab & "[pc view]", ' RankCheckTests
        "34950" & vbTab & "dev", ' RankCheckTests
        "35012" & vbTab & "opt", ' RankCheckTests
        "35074" & vbTab & "reg", ' RankCheckTests
        "35124" & vbTab & "[data-r='", ' RankCheckTests
        "35148" & vbTab & "']", ' RankCheckTests
        "43946" & vbTab & "\[norank].txt" ' StartTests
    }

    ''' <summary>A new INI whose saved engine ([E4]) starts no back-end browser when a main window opens and restores it.</summary>
    Function QuietIni() As String
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllLines(path, {"[[S]]", "kEngine=[E4]"})
        Return path
    End Function

    Sub EnsureWritten()
        Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(normeTix.TextCipher).Assembly.Location), "normeTix.strings")
        File.WriteAllLines(path, Entries)
    End Sub
End Module
