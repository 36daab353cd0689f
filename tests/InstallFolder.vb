''' <summary>
''' A temporary install folder for the built program, laid out as Form1 names its files. On Linux
''' File.Exists, Copy, ReadAllText and Delete take a name such as Dir\app.exe as one file whose
''' name holds the backslash, while Process.Start runs Dir/app.exe, so both forms are laid out.
''' </summary>
Public Class InstallFolder
    Implements IDisposable

    Public Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Parent As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Folder As String = Path.Combine(Parent, "inst")
    Private ReadOnly processes As New List(Of Process)

    Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>
    ''' Puts the stand-in edition where Process.Start runs startName and, given checkName, where
    ''' File.Exists looks for it (Mono loads that file first when the names match). The
    ''' serialkey.txt and serverip.info already beside the program are linked from the stand-in's
    ''' folder to where Form1 copies them, so its record shows what was copied before it started.
    ''' Returns the path of that record.
    ''' </summary>
    Public Function AddEdition(startName As String, Optional checkName As String = Nothing) As String
        Dim edition As String = Path.Combine(Folder, startName.Replace("\", "/"))
        Dim editionFolder As String = Path.GetDirectoryName(edition)
        Directory.CreateDirectory(editionFolder)
        File.Copy(Path.Combine(Bin, "Edition.exe"), edition)
        If checkName IsNot Nothing Then File.Copy(edition, Path.Combine(Folder, checkName))
        For Each name As String In {"serialkey.txt", "serverip.info"}
            Dim copied As String = Folder & "\" & startName.Remove(startName.LastIndexOf("\") + 1) & name
            If File.Exists(Folder & "\" & name) Then Run("ln", String.Format("-s '{0}' '{1}'", copied, Path.Combine(editionFolder, name))).WaitForExit()
        Next
        Return Path.Combine(editionFolder, "started.txt")
    End Function

    ''' <summary>Starts a process of this name that sleeps until it is stopped.</summary>
    Public Function RunHelper(name As String) As Process
        Dim helper As String = Path.Combine(Parent, name)
        File.Copy("/bin/sleep", helper)
        Return Run(helper, "600")
    End Function

    ''' <summary>Starts the program from this folder, as the README does.</summary>
    Public Sub StartProgram()
        For Each file As String In Directory.GetFiles(Bin, "ValsaRio.exe*").Concat(Directory.GetFiles(Bin, "System.*.dll"))
            IO.File.Copy(file, Path.Combine(Folder, Path.GetFileName(file)))
        Next
        Run("mono", "ValsaRio.exe")
    End Sub

    Public Function Run(program As String, arguments As String) As Process
        Dim started As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.WorkingDirectory = Folder, .UseShellExecute = False})
        processes.Add(started)
        Return started
    End Function

    ''' <summary>The stand-in's record once it has written it, or "" after 20 seconds.</summary>
    Public Shared Function Record(path As String) As String
        WaitFor(Function() File.Exists(path) AndAlso File.ReadAllText(path) <> "")
        Return If(File.Exists(path), File.ReadAllText(path), "")
    End Function

    ''' <summary>True when 2 seconds on there is still no record, time enough for a started stand-in.</summary>
    Public Shared Function NotStarted(record As String) As Boolean
        Threading.Thread.Sleep(2000)
        Return Not File.Exists(record)
    End Function

    Public Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Now.AddSeconds(20)
        Do Until condition() OrElse Now > deadline
            Threading.Thread.Sleep(100)
        Loop
        Return condition()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each started As Process In processes
            If Not started.HasExited Then started.Kill()
        Next
        Directory.Delete(Parent, True)
    End Sub
End Class
