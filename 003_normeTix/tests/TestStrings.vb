<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Writes the tests' own normeTix.strings (invented values) beside the program before the first lookup.
''' </summary>
Module TestStrings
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
        "44074" & vbTab & "[/limit]", ' LoginTests
        "39606" & vbTab & "[empty]", ' ReportTests
        "40290" & vbTab & "Software\\normeTixTests\\[report]", ' ReportTests
        "40374" & vbTab & "[out]", ' ReportTests
        "40384" & vbTab & "\\", ' ReportTests
        "40390" & vbTab & "[T]", ' ReportTests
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
        "43946" & vbTab & "\[norank].txt" ' StartTests
    }

    Sub EnsureWritten()
        Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(normeTix.TextCipher).Assembly.Location), "normeTix.strings")
        File.WriteAllLines(path, Entries)
    End Sub
End Module
