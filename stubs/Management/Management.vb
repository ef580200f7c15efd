' Stand-in for System.Management (WMI), whose ManagementObjectSearcher.Get Mono can't run. It
' answers only the Win32_SerialPort query, from the machine itself: one object for each entry of
' /dev/serial/by-id, whose Name is the entry's file name and whose DeviceID is the serial port the
' entry links to, under the name that SerialPort.GetPortNames lists (such as /dev/ttyACM0).
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace System.Management

    Public Class ManagementException
        Inherits SystemException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ManagementObject
        Private ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(name As String, deviceID As String)
            Properties("Name") = name
            Properties("DeviceID") = deviceID
        End Sub

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                If Not Properties.ContainsKey(propertyName) Then Throw New ManagementException("Not found: " & propertyName)
                Return Properties(propertyName)
            End Get
        End Property
    End Class

    Public Class ManagementObjectCollection
        Inherits ObjectModel.ReadOnlyCollection(Of ManagementObject)

        Friend Sub New(items As IList(Of ManagementObject))
            MyBase.New(items)
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private Const ById = "/dev/serial/by-id"
        Private ReadOnly Query As String

        <DllImport("libc", SetLastError:=True)>
        Private Shared Function readlink(path As String, buffer As Byte(), size As IntPtr) As IntPtr
        End Function

        Public Sub New(scope As String, queryString As String)
            Query = queryString
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            If Query.IndexOf("Win32_SerialPort", StringComparison.OrdinalIgnoreCase) < 0 Then
                Throw New ManagementException("Invalid class")
            End If
            Dim ports As New List(Of ManagementObject)
            If Directory.Exists(ById) Then
                For Each entry As String In Directory.GetFileSystemEntries(ById)
                    Dim target(4095) As Byte
                    Dim length As Integer = readlink(entry, target, New IntPtr(target.Length)).ToInt32()
                    If length > 0 Then
                        Dim port As String = Path.GetFullPath(Path.Combine(ById, Encoding.UTF8.GetString(target, 0, length)))
                        ports.Add(New ManagementObject(Path.GetFileName(entry), port))
                    End If
                Next
            End If
            Return New ManagementObjectCollection(ports)
        End Function
    End Class

End Namespace
