' Declares the kernel32 calls and structures used to open a HID device path, move raw report bytes
' and close the handle. SVHID.Init opens each candidate path through the CreateFile overload that
' takes SECURITY_ATTRIBUTES and returns an Integer handle. SVHID.Read and Write pass that handle
' to ReadFile and WriteFile, and CloseHandle releases it.
Option Strict On
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles

Friend NotInheritable Class FileIO
#Region "FileIO Constants"
    '==================================================================================================
    ' FileIO API Constants
    '==================================================================================================

    Public Const GENERIC_READ As Integer = &H80000000
    ''' <summary>
    ''' &amp;H80000000 sets the sign bit, so GENERIC_READ is a negative Integer; Init ORs both
    ''' constants into one read-write access mask.
    ''' </summary>
    Public Const GENERIC_WRITE As Integer = &H40000000
    Public Const OPEN_EXISTING As Short = 3
    Public Const FILE_SHARE_READ As Short = 1
    ''' <summary>
    ''' ORed with FILE_SHARE_READ so that other handles can still open the device while this one is
    ''' open.
    ''' </summary>
    Public Const FILE_SHARE_WRITE As Short = 2
    ''' <summary>
    ''' The Integer CreateFile overload returns this on failure; Init treats any other value as an
    ''' open device.
    ''' </summary>
    Public Const INVALID_HANDLE_VALUE As Integer = -1

#End Region

#Region "FileIO Delegates"
    <DllImport("kernel32.dll", EntryPoint:="CreateFile", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As UInt32, ByVal dwShareMode As Int32, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Int32, ByVal dwFlagsAndAttributes As Int32, ByVal hTemplateFile As Int32) As SafeFileHandle
    End Function

    ''' <summary>
    ''' Returns the raw handle as an Integer, which the caller must release with CloseHandle.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="CreateFile", CharSet:=CharSet.Auto)> _
    Public Shared Function CreateFile(ByVal lpFileName As String, _
                          ByVal dwDesiredAccess As Integer, _
                          ByVal dwShareMode As Integer, _
                          ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, _
                          ByVal dwCreationDisposition As Integer, _
                          ByVal dwFlagsAndAttributes As Integer, _
                          ByVal hTemplateFile As Integer) As Integer
    End Function

    <DllImport("kernel32.dll", EntryPoint:="CloseHandle")> _
    Public Shared Function CloseHandle(ByVal hObject As Integer) As Boolean
    End Function

    ''' <summary>
    ''' The ByRef Byte passes the address of the element given, so passing mReadBuffer(0) lets the
    ''' call fill the array from its start; the array must hold nNumberOfBytesToRead bytes.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="ReadFile")> _
    Public Shared Function ReadFile(ByVal hFile As Integer, _
                        ByRef lpBuffer As Byte, _
                        ByVal nNumberOfBytesToRead As Integer, _
                        ByRef lpNumberOfBytesRead As Integer, _
                        ByRef lpOverlapped As OVERLAPPED) As Boolean
    End Function

    ''' <summary>
    ''' Write passes 0 here, which gives a plain blocking write with no OVERLAPPED structure.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="WriteFile")> _
    Public Shared Function WriteFile(ByVal hFile As Integer, _
                         ByRef lpBuffer As Byte, _
                         ByVal nNumberOfBytesToWrite As Integer, _
                         ByRef lpNumberOfBytesWritten As Integer, _
                         ByVal lpOverlapped As Integer) As Boolean
    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetLastError")> _
    Public Shared Function GetLastError() As Integer
    End Function
#End Region

#Region "FileIO Structures"
    '=================================================================================
    ' FileIO API Structures
    '=================================================================================

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As Integer
        ''' <summary>
        ''' A nonzero value makes the handle inheritable by child processes; Init sets -1.
        ''' </summary>
        Dim bInheritHandle As Integer

    End Structure
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure OVERLAPPED
        Dim Internal As Integer
        Dim InternalHigh As Integer
        Dim Offset As Integer
        Dim OffsetHigh As Integer
        Dim hEvent As Integer

    End Structure

    <StructLayoutAttribute(LayoutKind.Sequential)>
    Structure SP_DEVICE_INTERFACE_DETAIL_DATA
        Dim cbSize As Integer
        Dim DevicePath As String

    End Structure

#End Region

End Class
