' Stands in for Windows Management Instrumentation (WMI), a Windows host that these machines lack
' and whose System.Management Mono does not implement. It holds only the members that Form1 calls
' and answers them from the instances listed in wmi.txt in the working folder (see Repository).

''' <summary>
''' The instances that WMI would hold: the lines of wmi.txt in the working folder. Each line is a
''' class name, then Name=Value properties, separated by tabs; the first property is the key that
''' the instance's path names, as in Win32_LogicalDisk.DeviceID='E:'. An association such as
''' Win32_LogicalDiskToPartition names the paths of the two instances it joins in its Antecedent
''' and Dependent properties. Lines starting with # are comments.
''' </summary>
Friend Module Repository
    Function Instances() As List(Of ManagementObject)
        Dim found As New List(Of ManagementObject)
        For Each line As String In IO.File.ReadAllLines("wmi.txt")
            Dim fields() As String = line.Split(ControlChars.Tab)
            If fields.Length < 2 OrElse line.StartsWith("#") Then Continue For
            Dim properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each field As String In fields.Skip(1)
                properties(field.Remove(field.IndexOf("="c))) = field.Substring(field.IndexOf("="c) + 1)
            Next
            found.Add(New ManagementObject(fields(0) & "." & fields(1).Insert(fields(1).IndexOf("="c) + 1, "'") & "'", properties))
        Next
        Return found
    End Function

    ''' <summary>WMI compares class names, keys and key values without regard to case.</summary>
    Function SamePath(path As Object, other As String) As Boolean
        Return String.Equals(path, other, StringComparison.OrdinalIgnoreCase)
    End Function
End Module

Public Class ManagementObject
    Friend ReadOnly Path As String
    Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Binds to the instance at an object path such as Win32_LogicalDisk.DeviceID='E:'.</summary>
    Public Sub New(path As String)
        Me.Path = path
        Dim found As ManagementObject = Instances().Find(Function(instance) SamePath(instance.Path, path))
        If found IsNot Nothing Then Properties = found.Properties
    End Sub

    Friend Sub New(path As String, properties As Dictionary(Of String, Object))
        Me.Path = path
        Me.Properties = properties
    End Sub

    Friend ReadOnly Property ClassName As String
        Get
            Return Path.Remove(Path.IndexOf("."c))
        End Get
    End Property

    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            Return Properties(propertyName)
        End Get
    End Property

    ''' <summary>The instances of relatedClass that an association joins to this one.</summary>
    Public Function GetRelated(relatedClass As String) As ManagementObjectCollection
        Dim all As List(Of ManagementObject) = Instances()
        Dim related As New List(Of ManagementObject)
        For Each link As ManagementObject In all.Where(Function(instance) instance.Properties.ContainsKey("Antecedent"))
            Dim other As Object = If(SamePath(link("Antecedent"), Path), link("Dependent"), If(SamePath(link("Dependent"), Path), link("Antecedent"), Nothing))
            related.AddRange(all.Where(Function(instance) SamePath(instance.Path, other) AndAlso SamePath(instance.ClassName, relatedClass)))
        Next
        Return New ManagementObjectCollection(related)
    End Function
End Class

Public Class ManagementClass
    Private ReadOnly className As String

    Public Sub New(path As String)
        className = path
    End Sub

    Public Function GetInstances() As ManagementObjectCollection
        Return New ManagementObjectCollection(Instances().Where(Function(instance) SamePath(instance.ClassName, className)))
    End Function
End Class

Public Class ManagementObjectSearcher
    Private ReadOnly queryString As String

    Public Sub New(queryString As String)
        Me.queryString = queryString
    End Sub

    ''' <summary>Runs a query of the form Select * from ClassName: every instance of that class.</summary>
    Public Function [Get]() As ManagementObjectCollection
        Return New ManagementClass(queryString.Split(" "c).Last()).GetInstances()
    End Function
End Class

Public Class ManagementObjectCollection
    Implements IEnumerable

    Private ReadOnly objects As List(Of ManagementObject)

    Friend Sub New(objects As IEnumerable(Of ManagementObject))
        Me.objects = objects.ToList()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return objects.GetEnumerator()
    End Function
End Class
