''' <summary>Form1 with the parts that Windows and a person play, on a form that is not shown.</summary>
Public Class TestForm
    Inherits Form1

    ''' <summary>Sends WM_QUERYENDSESSION, then closes the form, as Windows does.</summary>
    Public Sub EndSession()
        Dim query As Message = Message.Create(Handle, &H11, IntPtr.Zero, IntPtr.Zero)
        WndProc(query)
        Close()
    End Sub

    Public Sub ClickUninstall()
        InvokeOnClick(Button1, EventArgs.Empty)
    End Sub
End Class

''' <summary>Form1.Start launches the portable edition from a drive letter.</summary>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly install As New InstallFolder
    Private ReadOnly first As String = AddPortable("자동파일백업")
    Private ReadOnly previous As String = Environment.CurrentDirectory

    Sub New()
        Environment.CurrentDirectory = install.Folder
    End Sub

    ''' <summary>
    ''' Lays out X:\folderName\AFB-Portable\AFBPortable.exe. Mono's Process.Start drops the drive
    ''' letter and looks for the program from the root, then Mono loads X:/folderName/... from the
    ''' working folder, where File.Exists looks for the name with backslashes.
    ''' </summary>
    Private Function AddPortable(folderName As String) As String
        Dim name As String = "\" & folderName & "\AFB-Portable\AFBPortable.exe"
        Directory.CreateDirectory("/" & folderName & "/AFB-Portable")
        File.Copy(Path.Combine(InstallFolder.Bin, "Edition.exe"), name.Replace("\", "/"))
        Return install.AddEdition("X:" & name, "X:" & name)
    End Function

    <Fact>
    Public Sub OnlyTheFirstFolderNameIsStarted()
        Dim second As String = AddPortable("AUTOFILEBACKUP")
        Form1.Start("X")
        Assert.StartsWith("started in", InstallFolder.Record(first))
        Assert.True(InstallFolder.NotStarted(second))
    End Sub

    <Fact>
    Public Sub NothingIsStartedWhileThePortableEditionRuns()
        install.RunHelper("AFBPortable")
        Form1.Start("X")
        Assert.True(InstallFolder.NotStarted(first))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = previous
        install.Dispose()
        For Each folderName As String In {"/자동파일백업", "/AUTOFILEBACKUP"}
            If Directory.Exists(folderName) Then Directory.Delete(folderName, True)
        Next
    End Sub
End Class

''' <summary>Shutdown, ordinary close and Uninstall.</summary>
Public Class CloseTests
    <Fact>
    Public Sub ShutdownStopsHelpersHidesTrayIconAndDisposes()
        Using install As New InstallFolder
            Dim helpers As Process() = {"AFBSoft_start", "NetAutoBackup_start_winXP", "AFBSoft_start_winXP"}.Select(AddressOf install.RunHelper).ToArray()
            Dim form As New TestForm
            Dim closed As Boolean = False
            AddHandler form.FormClosed, Sub() closed = True
            form.EndSession()
            Assert.True(closed) ' A cancelled close would veto the end of the session.
            Assert.False(form.NotifyIcon1.Visible)
            Assert.True(form.IsDisposed)
            Assert.True(InstallFolder.WaitFor(Function() helpers.All(Function(helper) helper.HasExited)))
        End Using
    End Sub

    <Fact>
    Public Sub OrdinaryCloseDisposesAndLeavesHelpersAlone()
        Using install As New InstallFolder
            Dim helper As Process = install.RunHelper("AFBSoft_start")
            Dim form As New Form1
            Dim handle As IntPtr = form.Handle ' Close sends WM_CLOSE only to a form with a handle.
            form.Close()
            Assert.True(form.IsDisposed)
            Threading.Thread.Sleep(500)
            Assert.False(helper.HasExited)
        End Using
    End Sub

    <Fact>
    Public Sub UninstallDeletesTheStarterFromTheProgramFolder()
        Dim starter As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location) & "\AFBPortableStarter.exe"
        File.WriteAllText(starter, "")
        Dim form As New TestForm
        form.ClickUninstall()
        Assert.False(File.Exists(starter))
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub UninstallWithoutTheStarterStillDisposes()
        Dim form As New TestForm
        form.ClickUninstall()
        Assert.True(form.IsDisposed)
    End Sub
End Class
