' Runs as a hidden launcher. On load it kills leftover helper processes by name, starts the first
' installed program it finds in a fixed list of folders, kills a second set of helpers, and then
' stays in the Starter loop inside the Load handler. Starter relaunches the portable program
' whenever no process of that name is running, finding it through a marker file, a saved path or a
' drive scan. The loop ends only when keepRunning turns False, which Form1_Closing does after
' WndProc has seen a session-end query. The WMI helpers at the end each work on their own from a
' drive letter.
Imports System.Management

Public Class Form1
    ''' <summary>
    ''' Win32 call declared with Integer parameters. Starter passes -1 for both sizes, which asks
    ''' Windows to trim the working set of the process whose handle is given.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As Integer, _
   ByVal dwMinimumWorkingSetSize As Integer, _
   ByVal dwMaximumWorkingSetSize As Integer) As Integer

    ''' <summary>
    ''' Application folder. Only Button1_Click uses it, to locate the starter executable it deletes.
    ''' </summary>
    Dim foldername As String = My.Application.Info.DirectoryPath
    ''' <summary>
    ''' Loop flag for Starter. Starter sets it True on entry, and only Form1_Closing sets it False,
    ''' after a shutdown query. While it is True, form1_FormClosing cancels every close.
    ''' </summary>
    Dim keepRunning As Boolean = True
    ''' <summary>
    ''' Window message value 0x11, the query Windows sends to top-level windows before a session
    ''' ends.
    ''' </summary>
    Private Shared WM_QUERYENDSESSION As Integer = &H11
    ''' <summary>
    ''' Shared one-shot flag. WndProc sets it when the query arrives, and Form1_Closing clears it
    ''' again once it has acted on it.
    ''' </summary>
    Shared systemShutdown As Boolean = False
    ''' <summary>
    ''' Only watches messages. Every message, the shutdown query included, still goes to the base
    ''' handler, so the form answers the query as usual. An exception from either step is swallowed
    ''' and does not leave WndProc.
    ''' </summary>
    Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            If m.Msg = WM_QUERYENDSESSION Then
                'This is sent when Windows needs to shutdown 
                systemShutdown = True
            End If

            MyBase.WndProc(m)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub form1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' While Starter runs, closing is replaced by disposing the form. Once a shutdown has
        ' stopped it, Form1_Closing lets that close go on, so that Windows can end the session.
        If keepRunning Then e.Cancel = True
        Me.Dispose()
    End Sub
    'Handles OS shutdowns
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Acts only after the shutdown query has been seen. An ordinary close leaves all state
        ' alone, and form1_FormClosing cancels it while keepRunning is True.
        If systemShutdown = True Then
            ' Cleared first so that a later close is not treated as a shutdown again. Hiding the
            ' tray icon removes it before the process ends.
            systemShutdown = False
            NotifyIcon1.Visible = False
            e.Cancel = False
            ' Ends the Starter loop at its next check, so Form1_Load can finish, and stops
            ' form1_FormClosing from cancelling.
            keepRunning = False
            Try
                ' Each name has its own Try, so a failure on one name does not stop the others. A
                ' Kill that throws inside the loop skips the remaining processes of that name.
                Dim myprocesss() As Process = Process.GetProcessesByName("AFBSoft_start")
                Dim myprocesss2 As Process
                For Each myprocesss2 In myprocesss
                    myprocesss2.Kill()
                Next
            Catch ex2 As Exception

            End Try
            Try
                Dim myprocesss() As Process = Process.GetProcessesByName("NetAutoBackup_start_winXP")
                Dim myprocesss2 As Process
                For Each myprocesss2 In myprocesss
                    myprocesss2.Kill()
                Next
            Catch ex2 As Exception

            End Try
            Try
                Dim myprocesss() As Process = Process.GetProcessesByName("AFBSoft_start_winXP")
                Dim myprocesss2 As Process
                For Each myprocesss2 In myprocesss
                    myprocesss2.Kill()
                Next
            Catch ex2 As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' The form stays invisible. It stops leftover helpers, starts one installed edition, stops the
    ''' _start helpers, runs Starter until shutdown and then disposes itself.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These four settings keep the form off the screen and out of the taskbar while Load runs,
        ' and Load runs for the life of the program.
        Me.Opacity = 0
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.WindowState = FormWindowState.Minimized
        Me.ShowInTaskbar = False
        ' First sweep: kills leftover _winXP helpers by name. Each Kill has its own Try, so a
        ' process that has already exited or cannot be stopped does not keep the rest from being
        ' killed. A name with no running process gives an empty array and skips its loop.
        Try
            Dim myprocesss() As Process = Process.GetProcessesByName("afbsoft_start_winXP")
            For Each myprocesss2 As Process In myprocesss
                Try
                    myprocesss2.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss2_2() As Process = Process.GetProcessesByName("netautobackup_start_winXP")
            For Each myprocesss2_3 As Process In myprocesss2_2
                Try
                    myprocesss2_3.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss3() As Process = Process.GetProcessesByName("afbsoft_start_winXP")
            For Each myprocesss2 As Process In myprocesss3
                Try
                    myprocesss2.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss3x() As Process = Process.GetProcessesByName("afbwebdav_start_winXP")
            For Each myprocesss23 As Process In myprocesss3x
                Try
                    myprocesss23.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss4() As Process = Process.GetProcessesByName("damoa_start_winXP")
            For Each myprocesss14 As Process In myprocesss4
                Try
                    myprocesss14.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss5() As Process = Process.GetProcessesByName("easycloud_start_winXP")
            For Each myprocesss15 As Process In myprocesss5
                Try
                    myprocesss15.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss6() As Process = Process.GetProcessesByName("docukeeper_start_winXP")
            For Each myprocesss16 As Process In myprocesss6
                Try
                    myprocesss16.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss7() As Process = Process.GetProcessesByName("FileBee_start_winXP")
            For Each myprocesss17 As Process In myprocesss7
                Try
                    myprocesss17.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss8() As Process = Process.GetProcessesByName("CodeBackup_start_winXP")
            For Each myprocesss18 As Process In myprocesss8
                Try
                    myprocesss18.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss9() As Process = Process.GetProcessesByName("filesearch_start_winXP")
            For Each myprocesss19 As Process In myprocesss9
                Try
                    myprocesss19.Kill()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Me.ShowInTaskbar = False
        Try
            ' Chooses one program to start. The entries are tried in this order, and the first
            ' existing file wins because each start jumps to out. The paths are relative, so
            ' File.Exists and Process.Start resolve them against the current working directory,
            ' not the application folder. The lower-case names in the checks and the mixed-case
            ' names in the starts refer to the same file on the case-insensitive Windows file
            ' system.
            If System.IO.File.Exists("FileSearch\FileSearch.exe") Then
                Process.Start("FileSearch\FileSearch.exe")
                GoTo out
            End If
            If System.IO.File.Exists("DocuKeeperN\docukeepern.exe") Then
                Process.Start("DocuKeeperN\DocuKeeperN.exe")
                GoTo out
            End If
            If System.IO.File.Exists("EasyCloud\easycloud.exe") Then
                Process.Start("EasyCloud\EasyCloud.exe")
                GoTo out
            End If
            If System.IO.File.Exists("DocuKeeper_Server\docukeeper.exe") Then
                Process.Start("DocuKeeper_Server\docukeeper.exe")
                GoTo out
            End If
            If System.IO.File.Exists("EasyCloud\easycloud.exe") Then
                Process.Start("EasyCloud\EasyCloud.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-Gov\afbsoft.exe") Then
                Process.Start("AFB-Gov\AFBSoft.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-Home\afbsoft.exe") Then
                Process.Start("AFB-Home\AFBSoft.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-Home_kr\afbsoft.exe") Then
                Process.Start("AFB-Home_kr\AFBSoft.exe")
                GoTo out
            End If
            If System.IO.File.Exists("MibetroAS-Backup\afbsoft.exe") Then
                Process.Start("MibetroAS-Backup\AFBSoft.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-Nas\afbsoft.exe") Then
                Process.Start("AFB-Nas\AFBSoft.exe")
                GoTo out
            End If
            If System.IO.File.Exists("NetAutoBackup\netautobackup.exe") Then
                Process.Start("NetAutoBackup\NetAutoBackup.exe")
                GoTo out
            End If
            If System.IO.File.Exists("Damoa\damoa.exe") Then
                Process.Start("Damoa\damoa.exe")
                GoTo out
            End If
            If System.IO.File.Exists("DamoaDB\damoadb.exe") Then
                Process.Start("DamoaDB\DamoaDB.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-Enterprise_Client\afbsoft.exe") Then
                Try
                    ' Before the client starts, its serial key and server address files are copied
                    ' from the application folder, overwriting older copies. A missing source file
                    ' is ignored, so the client still starts.
                    System.IO.File.Copy(My.Application.Info.DirectoryPath & "\serialkey.txt", My.Application.Info.DirectoryPath & "\AFB-Enterprise_Client\serialkey.txt", True)
                Catch ex As Exception

                End Try
                Try
                    System.IO.File.Copy(My.Application.Info.DirectoryPath & "\serverip.info", My.Application.Info.DirectoryPath & "\AFB-Enterprise_Client\serverip.info", True)
                Catch ex As Exception

                End Try
                Process.Start("AFB-Enterprise_Client\AFBSoft.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-Enterprise_Server_kr\afbsoftAdmin.exe") Then
                Process.Start("AFB-Enterprise_Server_kr\AFBSoftAdmin.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-Enterprise_Server\afbsoftAdmin.exe") Then
                Process.Start("AFB-Enterprise_Server\AFBSoftAdmin.exe")
                GoTo out
            End If
            If System.IO.File.Exists("BlackHole\BlackHole.exe") Then
                Process.Start("BlackHole\BlackHole.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-Gladinet\afbsoft.exe") Then
                Process.Start("AFB-Gladinet\AFBSoft.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-BoxNet\afbboxnet.exe") Then
                Process.Start("AFB-BoxNet\AFBBoxNet.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-iCloud\afbiCloud.exe") Then
                Process.Start("AFB-iCloud\afbiCloud.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-DropBox\afbDropBox.exe") Then
                Process.Start("AFB-DropBox\afbDropBox.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-ADrive\afbadrive.exe") Then
                Process.Start("AFB-ADrive\AFBADrive.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-FtpCloud\afbftpcloud.exe") Then
                Process.Start("AFB-FtpCloud\AFBftpcloud.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-Webdav\afbwebdav.exe") Then
                Process.Start("AFB-Webdav\AFBWebdav.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-SkyDrive\AFBSkyDrive.exe") Then
                Process.Start("AFB-SkyDrive\AFBSkyDrive.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-gDocs\afbgdocs.exe") Then
                Process.Start("AFB-gDocs\AFBgDocs.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-s3\afbs3.exe") Then
                Process.Start("AFB-s3\AFBs3.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-FolderSync_Client\afbsoft.exe") Then
                Try
                    ' Same copy step as for the enterprise client, this time into this client's
                    ' folder.
                    System.IO.File.Copy(My.Application.Info.DirectoryPath & "\serialkey.txt", My.Application.Info.DirectoryPath & "\AFB-FolderSync_Client\serialkey.txt", True)
                Catch ex As Exception

                End Try
                Try
                    System.IO.File.Copy(My.Application.Info.DirectoryPath & "\serverip.info", My.Application.Info.DirectoryPath & "\AFB-FolderSync_Client\serverip.info", True)
                Catch ex As Exception

                End Try
                Process.Start("AFB-FolderSync_Client\AFBSoft.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-FolderSync_Server\afbsoftAdmin.exe") Then
                Process.Start("AFB-FolderSync_Server\AFBSoftAdmin.exe")
                GoTo out
            End If
            If System.IO.File.Exists("AFB-FolderSync_Server_kr\afbsoftAdmin.exe") Then
                Process.Start("AFB-FolderSync_Server_kr\AFBSoftAdmin.exe")
                GoTo out
            End If
            If System.IO.File.Exists("FileBee\filebee.exe") Then
                Process.Start("FileBee\FileBee.exe")
                GoTo out
            End If
            If System.IO.File.Exists("CodeBackup\codebackup.exe") Then
                Process.Start("CodeBackup\codebackup.exe")
                GoTo out
            End If
        Catch ex As Exception

        End Try
' Reached after a start, after an exception anywhere in the chain (which skips the remaining
' entries), or when no listed file exists. In every case the second sweep and Starter run.
out:
        ' Second sweep, for helpers without the _winXP suffix. Here the Try wraps the whole loop,
        ' so a Kill that throws skips the remaining processes of that name.
        Try
            Dim myprocesss9() As Process = Process.GetProcessesByName("FileSearch_start")
            For Each myprocesss19 As Process In myprocesss9
                myprocesss19.Kill()
            Next
        Catch ex As Exception

        End Try

        Try
            Dim myprocesss9() As Process = Process.GetProcessesByName("FileBee_start")
            For Each myprocesss19 As Process In myprocesss9
                myprocesss19.Kill()
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss9() As Process = Process.GetProcessesByName("AFBSoft_start")
            For Each myprocesss19 As Process In myprocesss9
                myprocesss19.Kill()
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss9() As Process = Process.GetProcessesByName("NetAutoBackup_start")
            For Each myprocesss19 As Process In myprocesss9
                myprocesss19.Kill()
            Next
        Catch ex As Exception

        End Try
        Try
            Dim myprocesss9() As Process = Process.GetProcessesByName("BlackHole_start")
            For Each myprocesss19 As Process In myprocesss9
                myprocesss19.Kill()
            Next
        Catch ex As Exception

        End Try
        ' Starter blocks here until keepRunning becomes False, so Load does not return while the
        ' program runs. Its DoEvents calls keep the form's messages, the shutdown query included,
        ' being handled.
        Starter()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Waits for the portable program to become launchable from driveletter, a bare letter such as
    ''' "E" that becomes "E:\...". The first of the two folder layouts found is started, and that
    ''' ends the wait. If the program is already running, nothing is started and the method just
    ''' waits out its attempts.
    ''' </summary>
    Shared Sub Start(ByVal driveletter As String)
        Dim attempts As Integer = 0
        Try
            ' attempts counts 0 to 3. With no launch, the loop sleeps four times at 1300 ms, about
            ' 5.2 s in all.
            Do While attempts < 4
                Application.DoEvents()
                If Process.GetProcessesByName("AFBPortable").Length = 0 Then
                    If System.IO.File.Exists(driveletter + ":\자동파일백업\AFB-Portable\AFBPortable.exe") Then
                        Process.Start(driveletter + ":\자동파일백업\AFB-Portable\AFBPortable.exe")
                        Exit Do
                    ElseIf System.IO.File.Exists(driveletter + ":\AUTOFILEBACKUP\AFB-Portable\AFBPortable.exe") Then
                        Process.Start(driveletter + ":\AUTOFILEBACKUP\AFB-Portable\AFBPortable.exe")
                        Exit Do
                    End If
                End If
                Threading.Thread.Sleep(1300)
                attempts = attempts + 1
            Loop
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs until keepRunning is False and sleeps 3000 ms per pass. Counting passes from 1,
    ''' passCount reaches 3 on pass 4 and then on every third pass after it (4, 7, 10...). So the
    ''' working set is trimmed first after about 12 s, then about every 9 s.
    ''' </summary>
    Private Sub Starter()
        Dim passCount As Integer = 0
        keepRunning = True
        Try
            Do While keepRunning = True
                Application.DoEvents()
                ' Nothing is started while any process with this name is running. The checks below
                ' run only when it is absent.
                If Process.GetProcessesByName("AFBPortable").Length = 0 Then
                    ' The marker file holds a drive name. While that drive is ready and still
                    ' holds the program in either layout, the marker is kept and nothing is
                    ' launched. When the drive is not ready or no longer holds the program, the
                    ' marker is deleted, and the next pass, 3 s later, takes the launch branch.
                    If System.IO.File.Exists("c:\itsoulsoft\afbportable\exitnormal") Then
                        ' These lines sit outside any inner Try. An unreadable file, or text
                        ' DriveInfo rejects (it needs a drive letter such as "E", "E:" or "E:\"),
                        ' throws to the Catch around the whole loop, and that ends Starter.
                        Dim mydir As String = System.IO.File.ReadAllText("c:\itsoulsoft\afbportable\exitnormal").Trim()
                        Dim driveinfo As New System.IO.DriveInfo(mydir)
                        If driveinfo.IsReady Then
                            ' True only when neither layout has the executable. driveinfo.Name
                            ' already ends with a backslash, for example "E:\".
                            If (Not System.IO.File.Exists((driveinfo.Name & "자동파일백업\AFB-Portable\AFBPortable.exe")) And System.IO.File.Exists((driveinfo.Name + "AUTOFILEBACKUP\AFB-Portable\AFBPortable.exe")) = False) Then
                                Try
                                    System.IO.File.Delete("c:\itsoulsoft\afbportable\exitnormal")
                                Catch ex As Exception

                                End Try
                            End If
                        Else
                            Try
                                System.IO.File.Delete("c:\itsoulsoft\afbportable\exitnormal")
                            Catch ex As Exception

                            End Try
                        End If
                    Else
                        Try
                            ' Launch branch. It acts only when the saved-path file exists. The
                            ' file's whole text is used as a path, and if that file exists it is
                            ' started and the drive scan is skipped.
                            If System.IO.File.Exists("C:\ITSOULSOFT\AFBPORTABLE\portabledir.lst") Then
                                Dim appPath As String = System.IO.File.ReadAllText("C:\ITSOULSOFT\AFBPORTABLE\portabledir.lst")
                                If System.IO.File.Exists(appPath) Then
                                    Process.Start(appPath)
                                    GoTo out
                                End If
                                ' Scans fixed and removable drives in the order Windows lists
                                ' them. The DLL named here is the test, and the executable is
                                ' started from that same folder on the first drive that has it.
                                ' Each drive has its own Try, so an unready drive does not stop
                                ' the scan.
                                For Each d As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives
                                    Try
                                        If d.DriveType = IO.DriveType.Fixed Or d.DriveType = IO.DriveType.Removable Then
                                            If System.IO.File.Exists((d.Name + "자동파일백업\AFB-Portable\SelviRexAuthPortable.dll")) Then
                                                Process.Start(d.Name + "자동파일백업\AFB-Portable\AFBPortable.exe")
                                                Exit For
                                            ElseIf System.IO.File.Exists((d.Name + "AUTOFILEBACKUP\AFB-Portable\SelviRexAuthPortable.dll")) Then
                                                Process.Start(d.Name + "AUTOFILEBACKUP\AFB-Portable\AFBPortable.exe")
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
out:
                ' Every pass ends here, a launch pass included, so the loop checks about every 3 s
                ' plus the time the checks take.
                Threading.Thread.Sleep(3000)
                Try
                    If passCount = 3 Then
                        Try
                            ' Trims this process's own working set, ignoring any failure.
                            SetProcessWorkingSetSize(Diagnostics.Process.GetCurrentProcess.Handle, -1, -1)
                        Catch ex As Exception

                        End Try
                        passCount = 0
                    End If
                Catch ex As Exception

                End Try
                passCount = passCount + 1
            Loop
        Catch ex As Exception

        End Try
        ' Reached when keepRunning has been cleared or an exception has escaped the loop body.
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Maps a drive letter ("E:" or "E:\") through WMI to its partitions and physical disk, then
    ''' finds that disk again among all Win32_DiskDrive instances to read its PnP device ID. It
    ''' returns True as soon as a matching disk's PnP ID does not start with "USBSTOR". It returns
    ''' False when every match does, or when the letter has no related partition. Exceptions are not
    ''' caught, so an unknown letter surfaces to the caller.
    ''' </summary>
    Public Function judgeUsbDrive(ByVal driveletter As String) As Boolean
        Dim oDisk As ManagementObject
        oDisk = New ManagementObject("Win32_LogicalDisk.DeviceID='" _
                                        + driveletter.TrimEnd("\") + "'")
        Dim diskPartition As ManagementObject
        Dim diskDrive As ManagementObject
        Dim manageDisk As ManagementObject
        Dim classDisk As ManagementClass
        Dim manageDiskCollection As ManagementObjectCollection
        Dim pnpDeviceId As String
        For Each diskPartition In oDisk.GetRelated("Win32_DiskPartition")
            For Each diskDrive In diskPartition.GetRelated("Win32_DiskDrive")
                classDisk = New ManagementClass("Win32_DiskDrive")
                manageDiskCollection = classDisk.GetInstances
                For Each manageDisk In manageDiskCollection

                    ' DeviceID is compared as text, in the form "\\.\PHYSICALDRIVE1" on both
                    ' sides.
                    If manageDisk("DeviceID").ToString = diskDrive("DeviceID").ToString Then
                        pnpDeviceId = manageDisk("PnPDeviceID").ToString
                        If Not (pnpDeviceId.StartsWith("USBSTOR")) Then
                            Return True
                        End If
                    End If

                Next

            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns on the first disk whose upper-cased caption contains "USB " (with the space) and has
    ''' the logical disk drvname ("E:" or "E:\"). The Boolean True comes back as the string "True".
    ''' Otherwise it returns "".
    ''' </summary>
    Public Function getUsbDrive(ByVal drvname As String) As String
        Try
            ' Walks in the other direction from judgeUsbDrive: every physical disk, then its
            ' partitions, then their logical disks. The loop variables are Object, so these calls
            ' are late-bound. A disk whose caption or relations cannot be read throws and is
            ' skipped by the inner Try.
            Dim classDisk As New System.Management.ManagementClass("Win32_DiskDrive")
            Dim instances As ManagementObjectCollection = classDisk.GetInstances
            Dim diskDrive As Object
            For Each diskDrive In instances
                Try
                    For Each diskPartition As Object In diskDrive.getrelated("Win32_DiskPartition")
                        For Each logicalDisk As Object In diskPartition.getrelated("Win32_LogicalDisk")
                            If diskDrive("caption").toupper.indexof("USB ") <> -1 AndAlso logicalDisk("DeviceID") = drvname.TrimEnd("\") Then
                                Return True
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Finds the CD-ROM drive whose Drive property starts with driveletter. Only the WMI side is
    ''' upper-cased, so driveletter must be a single capital letter such as "D"; "d" or "D:" never
    ''' match. It returns that drive's DeviceID cut after the last backslash, so "A\B\C" gives
    ''' "A\B\", or Nothing when no drive matches.
    ''' </summary>
    Public Function getCDRomInfo(ByVal driveletter As String) As String
        Dim searcher As New System.Management.ManagementObjectSearcher( _
  "Select * from Win32_CDROMDrive")
        Dim mc As System.Management.ManagementObject
        Try
            For Each mc In searcher.Get()
                ' A drive whose Drive or DeviceID is missing throws here and is skipped.
                Try
                    If mc("Drive").substring(0, 1).toupper = driveletter Then
                        Return mc("DeviceID").substring(0, mc("DeviceID").lastindexof("\") + 1)
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same WMI walk as judgeUsbDrive, but a disk whose PnP ID does not start with "USBSTOR" throws
    ''' ApplicationException instead of returning. It returns "" when the letter has no related
    ''' partition.
    ''' </summary>
    Public Function GetUSBSerialNumber(ByVal DriveLetter As String) As String
        Dim SerialNumber As String = ""
        Dim oDisk As ManagementObject
        oDisk = New ManagementObject("Win32_LogicalDisk.DeviceID='" _
                                        + DriveLetter.TrimEnd("\") + "'")
        Dim diskPartition As ManagementObject
        Dim diskDrive As ManagementObject
        Dim manageDisk As ManagementObject
        Dim classDisk As ManagementClass
        Dim manageDiskCollection As ManagementObjectCollection
        Dim pnpDeviceId As String
        Dim pieces() As String
        For Each diskPartition In oDisk.GetRelated("Win32_DiskPartition")
            For Each diskDrive In diskPartition.GetRelated("Win32_DiskDrive")
                classDisk = New ManagementClass("Win32_DiskDrive")
                manageDiskCollection = classDisk.GetInstances
                For Each manageDisk In manageDiskCollection
                    ' When several partitions lead to the same disk, each match recomputes the
                    ' same value, and the last assignment is the one returned.
                    If manageDisk("DeviceID").ToString = diskDrive("DeviceID").ToString Then

                        pnpDeviceId = manageDisk("PnPDeviceID").ToString
                        If Not (pnpDeviceId.StartsWith("USBSTOR")) Then
                            Throw New System.ApplicationException(
                               DriveLetter + " doesn't " +
                               "appear to be USB Device")
                        End If
                        ' Splits the PnP ID on both '\' and '&' and takes the second-to-last
                        ' piece. "USBSTOR\DISK&VEN_X&PROD_Y&REV_1\SER123&0" splits into USBSTOR,
                        ' DISK, VEN_X, PROD_Y, REV_1, SER123 and 0, so the result is SER123.
                        pieces = pnpDeviceId.Split("\&".ToCharArray)
                        SerialNumber = pieces(pieces.Length - 2)
                    End If
                Next
            Next
        Next
        Return SerialNumber
    End Function

    ''' <summary>
    ''' Deletes the starter executable from the application folder, ignoring any failure such as a
    ''' missing or in-use file, then disposes the form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            System.IO.File.Delete(foldername + "\AFBPortableStarter.exe")
        Catch ex As Exception

        End Try
        Me.Dispose()


    End Sub
End Class
