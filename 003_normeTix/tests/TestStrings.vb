<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Writes the tests' own normeTix.strings (invented values) beside the program before the first lookup.
''' </summary>
Module TestStrings
    Private ReadOnly Entries As String() = {
        "60192" & vbTab & "k3y!"
    }

    Sub EnsureWritten()
        Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(normeTix.TextCipher).Assembly.Location), "normeTix.strings")
        File.WriteAllLines(path, Entries)
    End Sub
End Module
