' Declares kernel32 file calls and their constants and structures for opening a device path and
' doing raw reads and writes. One CreateFile overload returns a SafeFileHandle. The other returns
' a plain Integer handle, the form CloseHandle, ReadFile and WriteFile take here.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles

Friend NotInheritable Class FileIO

    ''' <summary>
    ''' These hold the bit patterns &amp;H80000000 and &amp;H40000000; the read flag appears
    ''' negative because it is stored in a signed Integer.
    ''' </summary>
    Public Const GENERIC_READ As Integer = -2147483648
    Public Const GENERIC_WRITE As Integer = 1073741824
    Public Const OPEN_EXISTING As Short = 3
    Public Const FILE_SHARE_READ As Short = 1
    Public Const FILE_SHARE_WRITE As Short = 2
    ''' <summary>
    ''' CreateFile reports failure by returning this value.
    ''' </summary>
    Public Const INVALID_HANDLE_VALUE As Integer = -1

    <DllImport("kernel32.dll", EntryPoint:="CreateFile", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As UInteger, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As SafeFileHandle
    End Function

    <DllImport("kernel32.dll", EntryPoint:="CreateFile", CharSet:=CharSet.Auto)>
    Public Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
    End Function

    <DllImport("kernel32.dll", EntryPoint:="CloseHandle")>
    Public Shared Function CloseHandle(ByVal hObject As Integer) As Boolean
    End Function

    ''' <summary>
    ''' lpBuffer is a ByRef Byte, so the call receives the address of the Byte it is passed, and the
    ''' count sets how many bytes may follow it.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="ReadFile")>
    Public Shared Function ReadFile(ByVal hFile As Integer, ByRef lpBuffer As Byte, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByRef lpOverlapped As OVERLAPPED) As Boolean
    End Function

    <DllImport("kernel32.dll", EntryPoint:="WriteFile")>
    Public Shared Function WriteFile(ByVal hFile As Integer, ByRef lpBuffer As Byte, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Boolean
    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetLastError")>
    Public Shared Function GetLastError() As Integer
    End Function

    Public Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecurityDescriptor As Integer
        Public bInheritHandle As Integer
    End Structure

    ''' <summary>
    ''' Each field, hEvent included, is a 32-bit Integer.
    ''' </summary>
    Public Structure OVERLAPPED
        Public Internal As Integer
        Public InternalHigh As Integer
        Public Offset As Integer
        Public OffsetHigh As Integer
        Public hEvent As Integer
    End Structure

    ''' <summary>
    ''' Describes the detail record FindDeviceFromGuid reads by hand: a size field, then the path
    ''' text starting at offset 4.
    ''' </summary>
    Public Structure SP_DEVICE_INTERFACE_DETAIL_DATA
        Public cbSize As Integer
        Public DevicePath As String
    End Structure
End Class
