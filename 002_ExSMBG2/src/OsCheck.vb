' Asks the Windows GetVersionEx API for the OS version through a marshalled OSVERSIONINFO
' structure and reports whether that version is 6.2.
Imports System.Runtime.InteropServices

''' <summary>
''' OS判別クラス
''' </summary>
Public Class OsCheck
    <StructLayout(LayoutKind.Sequential)>
    Public Structure OSVERSIONINFO
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformId As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public szCSDVersion As String
    End Structure
    Public Declare Function GetVersionEx Lib "kernel32" (ByRef osvi As OSVERSIONINFO) As Boolean

    ''' <summary>
    ''' OS確認
    ''' </summary>
    Public Shared Function IsOsWindows8() As Boolean
        Dim osvi As New OSVERSIONINFO
        ' The size field must be filled before the call, because the API reads it to learn which
        ' structure layout it was given.
        osvi.dwOSVersionInfoSize = Marshal.SizeOf(osvi)
        ' The return value is ignored; if the call fails, the version fields stay 0 and the
        ' function returns False.
        GetVersionEx(osvi)
        If osvi.dwMajorVersion = 6 And osvi.dwMinorVersion = 2 Then
            Return True
        End If
        Return False
    End Function
End Class
