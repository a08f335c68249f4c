' Stand-in for WMI (System.Management), which Mono does not implement and which no Linux machine
' serves: only the members that Module0.Usb_ari calls. It answers "SELECT * FROM Win32_DiskDrive"
' with an optional "where Property='value'" from the disks this machine has under /sys/block: a
' disk whose device path runs through USB has InterfaceType USB, and its PNPDeviceID is made from
' its vendor, model, revision and the USB device's serial number.
Imports System.Runtime.InteropServices

Namespace System.Management

    Public Class ManagementObjectSearcher
        Private ReadOnly Query As String

        Public Sub New(ByVal scope As String, ByVal queryString As String)
            ' The scope argument is ignored here, unlike System.Management, which runs the query
            ' in the WMI namespace that scope names.
            Query = queryString
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim m As Match = Regex.Match(Query, "^\s*SELECT\s+\*\s+FROM\s+Win32_DiskDrive(\s+WHERE\s+(\w+)\s*=\s*'([^']*)')?\s*$", RegexOptions.IgnoreCase)
            ' Only this one Win32_DiskDrive query shape is understood here; real WMI accepts any
            ' WQL query.
            If Not m.Success Then Throw New NotSupportedException("WMI stand-in: " & Query)
            Dim found As New List(Of ManagementObject)
            For Each disk In Directory.GetFileSystemEntries("/sys/block")
                If Not Directory.Exists(Path.Combine(disk, "device")) Then Continue For
                Dim item As ManagementObject = DiskDrive(RealPath(Path.Combine(disk, "device")))
                If Not m.Groups(1).Success OrElse String.Equals(CStr(item.GetPropertyValue(m.Groups(2).Value)), m.Groups(3).Value, StringComparison.OrdinalIgnoreCase) Then
                    found.Add(item)
                End If
            Next
            Return New ManagementObjectCollection(found)
        End Function

        ' A Win32_DiskDrive for the block device whose device folder is dev.
        Private Shared Function DiskDrive(ByVal dev As String) As ManagementObject
            ' Only InterfaceType and PNPDeviceID are filled, where a real Win32_DiskDrive carries
            ' many more properties.
            Dim item As New ManagementObject
            Dim usb As String = dev
            Do While usb.Length > 1 AndAlso Not File.Exists(Path.Combine(usb, "idVendor"))
                usb = Path.GetDirectoryName(usb)
            Loop
            If usb.Length > 1 Then
                item.Properties("InterfaceType") = "USB"
                item.Properties("PNPDeviceID") = ("USBSTOR\DISK&VEN_" & Field(dev, "vendor") & "&PROD_" & Field(dev, "model") & _
                    "&REV_" & Field(dev, "rev") & "\" & Field(usb, "serial") & "&0").ToUpperInvariant()
            Else
                item.Properties("InterfaceType") = "SCSI"
                item.Properties("PNPDeviceID") = ("SCSI\DISK&VEN_" & Field(dev, "vendor") & "&PROD_" & Field(dev, "model")).ToUpperInvariant()
            End If
            Return item
        End Function

        ' One sysfs attribute, its blanks as underscores; empty when the file is not there.
        Private Shared Function Field(ByVal folder As String, ByVal name As String) As String
            Dim f As String = Path.Combine(folder, name)
            If Not File.Exists(f) Then Return ""
            Return File.ReadAllText(f).Trim().Replace(" "c, "_"c)
        End Function

        <DllImport("libc", EntryPoint:="realpath")>
        Private Shared Function realpath(ByVal name As String, ByVal resolved As IntPtr) As IntPtr
        End Function

        <DllImport("libc", EntryPoint:="free")>
        Private Shared Sub free(ByVal p As IntPtr)
        End Sub

        Private Shared Function RealPath(ByVal name As String) As String
            Dim p As IntPtr = realpath(name, IntPtr.Zero)
            Try
                Return Marshal.PtrToStringAnsi(p)
            Finally
                free(p)
            End Try
        End Function
    End Class

    Public Class ManagementObject
        Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Function GetPropertyValue(ByVal propertyName As String) As Object
            Dim value As Object = Nothing
            ' An unknown property name gives Nothing in this stub, unlike System.Management, which
            ' throws ManagementException.
            Properties.TryGetValue(propertyName, value)
            Return value
        End Function
    End Class

    Public Class ManagementObjectCollection
        Private ReadOnly Items As List(Of ManagementObject)

        Friend Sub New(ByVal found As List(Of ManagementObject))
            Items = found
        End Sub

        Public Function GetEnumerator() As ManagementObjectEnumerator
            Return New ManagementObjectEnumerator(Items)
        End Function

        Public Class ManagementObjectEnumerator
            Implements IDisposable
            Private ReadOnly Items As List(Of ManagementObject)
            Private Index As Integer = -1

            Friend Sub New(ByVal found As List(Of ManagementObject))
                Items = found
            End Sub

            Public Function MoveNext() As Boolean
                Index = Index + 1
                Return Index < Items.Count
            End Function

            Public ReadOnly Property Current As ManagementObject
                Get
                    Return Items(Index)
                End Get
            End Property

            Public Sub Dispose() Implements IDisposable.Dispose
                Index = Items.Count
            End Sub
        End Class
    End Class

End Namespace
