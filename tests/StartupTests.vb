''' <summary>The program, started from its install folder, launches the installed edition.</summary>
Public Class LaunchTests
    ''' <summary>
    ''' Both editions are laid out in the same way, and only EasyCloud is expected to be started.
    ''' </summary>
    <Fact>
    Public Sub OnlyTheEarlierEditionInLoadOrderIsStarted()
        Using install As New InstallFolder
            ' AddEdition returns the path of the record that the edition writes beside itself when
            ' it is started.
            Dim easyCloud As String = install.AddEdition("EasyCloud\EasyCloud.exe", "EasyCloud\easycloud.exe")
            Dim client As String = install.AddEdition("AFB-Enterprise_Client\AFBSoft.exe", "AFB-Enterprise_Client\afbsoft.exe")
            ' StartProgram does not wait for the program, so Record polls for up to 20 seconds for
            ' a non-empty record.
            install.StartProgram()
            Assert.StartsWith("started in", InstallFolder.Record(easyCloud))
            ' NotStarted gives the client 2 seconds, after the first edition has already started,
            ' to show that it was never launched.
            Assert.True(InstallFolder.NotStarted(client))
        End Using
    End Sub

    <Fact>
    Public Sub ClientEditionGetsKeyFilesCopiedFirstAndHelpersStop()
        Using install As New InstallFolder
            ' These backslash names are single files inside Folder on Linux. Because they exist,
            ' AddEdition links the client folder's copies back to where Form1 writes them.
            File.WriteAllText(install.Folder & "\serialkey.txt", "KEY-1")
            File.WriteAllText(install.Folder & "\serverip.info", "127.0.0.1")
            Dim client As String = install.AddEdition("AFB-Enterprise_Client\AFBSoft.exe", "AFB-Enterprise_Client\afbsoft.exe")
            ' A helper with a lower-case name is started as well, and both helpers are expected to
            ' have exited.
            Dim leftover As Process = install.RunHelper("afbsoft_start_winXP")
            Dim helper As Process = install.RunHelper("AFBSoft_start")
            install.StartProgram()
            ' The exact record shows each key file's trimmed contents as the client first saw
            ' them, so both files must be copied before it starts.
            Assert.Equal("started in " & Path.Combine(install.Folder, "AFB-Enterprise_Client") & vbLf &
                         "serialkey.txt: KEY-1" & vbLf & "serverip.info: 127.0.0.1" & vbLf, InstallFolder.Record(client))
            Assert.True(InstallFolder.WaitFor(Function() leftover.HasExited AndAlso helper.HasExited))
        End Using
    End Sub

    <Fact>
    Public Sub ClientEditionStartsWithoutSerialKey()
        Using install As New InstallFolder
            ' With no serialkey.txt written, no link is made for it, so the record shows (none)
            ' and the client is still expected to start.
            File.WriteAllText(install.Folder & "\serverip.info", "127.0.0.1")
            Dim client As String = install.AddEdition("AFB-FolderSync_Client\AFBSoft.exe", "AFB-FolderSync_Client\afbsoft.exe")
            install.StartProgram()
            Assert.EndsWith("serialkey.txt: (none)" & vbLf & "serverip.info: 127.0.0.1" & vbLf, InstallFolder.Record(client))
        End Using
    End Sub
End Class

''' <summary>Starter, run by Form1_Load, keeps the portable edition running.</summary>
Public Class StarterTests
    <Fact>
    Public Sub ProgramNamedInPortableDirListIsStarted()
        Using install As New InstallFolder
            Dim portable As String = install.AddEdition("Portable\AFBPortable.exe")
            ' The list file's name is a whole Windows path held as a single name inside Folder.
            ' Its content is the portable program's real Linux path.
            File.WriteAllText(Path.Combine(install.Folder, "C:\ITSOULSOFT\AFBPORTABLE\portabledir.lst"), Path.Combine(install.Folder, "Portable", "AFBPortable.exe"))
            install.StartProgram()
            Assert.StartsWith("started in", InstallFolder.Record(portable))
        End Using
    End Sub

    <Fact>
    Public Sub ExitNormalMarkerForDriveWithoutPortableEditionIsDeleted()
        Using install As New InstallFolder
            ' No portable edition is laid out, and the test waits up to 20 seconds for the program
            ' to delete this lower-case marker.
            Dim marker As String = Path.Combine(install.Folder, "c:\itsoulsoft\afbportable\exitnormal")
            File.WriteAllText(marker, "/")
            install.StartProgram()
            Assert.True(InstallFolder.WaitFor(Function() Not File.Exists(marker)))
        End Using
    End Sub
End Class
