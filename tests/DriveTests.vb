''' <summary>Form1's drive queries, answered by the WMI stand-in from wmi.txt.</summary>
Public Class DriveTests
    Implements IDisposable

    ''' <summary>An internal disk C:, a USB stick E: and a CD-ROM drive D:, as WMI lists them.</summary>
    Private Shared ReadOnly Drives As String() = {
        "Win32_DiskDrive|DeviceID=\\.\PHYSICALDRIVE0|Caption=ST1000 ATA Device|PnPDeviceID=IDE\DISKST1000\5&1",
        "Win32_DiskDrive|DeviceID=\\.\PHYSICALDRIVE1|Caption=SanDisk Cruzer USB Device|PnPDeviceID=USBSTOR\DISK&VEN_SANDISK&PROD_CRUZER\1234ABCD&0",
        "Win32_DiskPartition|DeviceID=Disk #0, Partition #0",
        "Win32_DiskPartition|DeviceID=Disk #1, Partition #0",
        "Win32_LogicalDisk|DeviceID=C:",
        "Win32_LogicalDisk|DeviceID=E:",
        "Win32_DiskDriveToDiskPartition|Antecedent=Win32_DiskDrive.DeviceID='\\.\PHYSICALDRIVE0'|Dependent=Win32_DiskPartition.DeviceID='Disk #0, Partition #0'",
        "Win32_DiskDriveToDiskPartition|Antecedent=Win32_DiskDrive.DeviceID='\\.\PHYSICALDRIVE1'|Dependent=Win32_DiskPartition.DeviceID='Disk #1, Partition #0'",
        "Win32_LogicalDiskToPartition|Antecedent=Win32_DiskPartition.DeviceID='Disk #0, Partition #0'|Dependent=Win32_LogicalDisk.DeviceID='C:'",
        "Win32_LogicalDiskToPartition|Antecedent=Win32_DiskPartition.DeviceID='Disk #1, Partition #0'|Dependent=Win32_LogicalDisk.DeviceID='E:'",
        "Win32_CDROMDrive|DeviceID=IDE\CDROMHL-DT-ST\5&2E0A&0&1.0.0|Drive=D:"}

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own temporary install
    ''' folder, its own Form1 and its own wmi.txt, and Dispose undoes the setup afterwards.
    ''' </summary>
    Private ReadOnly install As New InstallFolder
    ''' <summary>
    ''' This field is initialised before the constructor body moves the working folder, so it holds
    ''' the folder that Dispose must restore.
    ''' </summary>
    Private ReadOnly previous As String = Environment.CurrentDirectory
    Private ReadOnly form As New Form1

    ''' <summary>
    ''' The working folder moves into the install folder because Repository reads wmi.txt from the
    ''' working folder on every query.
    ''' </summary>
    Sub New()
        Environment.CurrentDirectory = install.Folder
        WriteDrives(Drives)
    End Sub

    ''' <summary>
    ''' Drives uses | between fields for readability, and Repository splits on tabs. For example,
    ''' "Win32_LogicalDisk|DeviceID=E:" becomes the instance at path
    ''' Win32_LogicalDisk.DeviceID='E:'.
    ''' </summary>
    Private Shared Sub WriteDrives(lines As IEnumerable(Of String))
        File.WriteAllLines("wmi.txt", lines.Select(Function(line) line.Replace("|", vbTab)))
    End Sub

    <Fact>
    Public Sub JudgeUsbDriveIsTrueForTheInternalDisk()
        Assert.True(form.judgeUsbDrive("C:\"))
        Assert.False(form.judgeUsbDrive("E:"))
    End Sub

    <Fact>
    Public Sub GetUsbDriveTellsWhetherAUsbDiskHasALogicalDisk()
        Assert.Equal("True", form.getUsbDrive("E:"))
        ' Only the Win32_LogicalDiskToPartition line ends with 'E:' in quotes, so E: and its USB
        ' disk remain in wmi.txt, but nothing links them any more.
        WriteDrives(Drives.Where(Function(line) Not line.EndsWith("'E:'")))
        Assert.Equal("", form.getUsbDrive("E:"))
    End Sub

    <Fact>
    Public Sub GetCDRomInfoGivesTheDeviceIdUpToItsLastBackslash()
        ' The CD-ROM's DeviceID is cut after its last backslash. No Win32_CDROMDrive has Drive=E:,
        ' so Nothing is expected for E.
        Assert.Equal("IDE\CDROMHL-DT-ST\", form.getCDRomInfo("D"))
        Assert.Null(form.getCDRomInfo("E"))
    End Sub

    <Fact>
    Public Sub GetUsbSerialNumberReadsTheUsbSticksPnpId()
        ' The USBSTOR PnPDeviceID ends in \1234ABCD&0. C: leads to a disk with an IDE PnPDeviceID,
        ' and F: has no Win32_LogicalDisk at all.
        Assert.Equal("1234ABCD", form.GetUSBSerialNumber("E:\"))
        Assert.Throws(Of ApplicationException)(Function() form.GetUSBSerialNumber("C:"))
        Assert.Equal("", form.GetUSBSerialNumber("F:"))
    End Sub

    ''' <summary>
    ''' The working folder is restored first, so that later tests do not look for wmi.txt in a
    ''' folder that install.Dispose then deletes.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = previous
        install.Dispose()
    End Sub
End Class
