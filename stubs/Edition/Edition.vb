' A stand-in for an installed edition of the backup program, which this project does not hold.
' Started, it appends to started.txt beside itself the folder it runs from and the serialkey.txt
' and serverip.info it finds there, then ends.
Module Edition
    Sub Main()
        ' Started as Dir\AFBSoft.exe, Mono on Linux keeps the backslash in this path; Windows reads
        ' both \ and / as separators, and so does this.
        Dim location As String = GetType(Edition).Assembly.Location
        Dim folder As String = location.Remove(location.LastIndexOfAny("\/".ToCharArray()))
        Dim record As String = "started in " & folder & vbLf
        For Each name As String In {"serialkey.txt", "serverip.info"}
            Dim path As String = IO.Path.Combine(folder, name)
            record &= name & ": " & If(IO.File.Exists(path), IO.File.ReadAllText(path).Trim(), "(none)") & vbLf
        Next
        IO.File.AppendAllText(IO.Path.Combine(folder, "started.txt"), record)
    End Sub
End Module
