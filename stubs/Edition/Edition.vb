' A stand-in for an installed edition of the backup program, which this project does not hold.
' Started, it appends to started.txt beside itself the folder it runs from and the serialkey.txt
' and serverip.info it finds there, then ends.
Module Edition
    Sub Main()
        ' Started as Dir\AFBSoft.exe, Mono on Linux keeps the backslashes in this path, where
        ' Windows reads them as separators.
        Dim folder As String = IO.Path.GetDirectoryName(GetType(Edition).Assembly.Location.Replace("\"c, IO.Path.DirectorySeparatorChar))
        Dim record As String = "started in " & folder & vbLf
        For Each name As String In {"serialkey.txt", "serverip.info"}
            Dim path As String = IO.Path.Combine(folder, name)
            record &= name & ": " & If(IO.File.Exists(path), IO.File.ReadAllText(path).Trim(), "(none)") & vbLf
        Next
        IO.File.AppendAllText(IO.Path.Combine(folder, "started.txt"), record)
    End Sub
End Module
