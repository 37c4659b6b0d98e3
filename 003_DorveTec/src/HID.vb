' Declares the hid.dll calls that SVHID uses to find and identify HID devices. Init asks
' HidD_GetHidGuid for the interface class GUID that drives the SetupDi enumeration. It then calls
' HidD_GetAttributes on each opened handle to read the vendor and product IDs, which CheckVenderID
' compares as decimal strings.
Option Strict On
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles

Friend NotInheritable Class Hid
#Region "HID Types, Structures, & Delegates"
    '=================================================================================
    ' HID Types
    '=================================================================================

    Friend Structure HIDD_ATTRIBUTES
        ''' <summary>
        ''' Must be set to Marshal.SizeOf of the structure before HidD_GetAttributes is called, as
        ''' Init does.
        ''' </summary>
        Friend Size As Integer
        ''' <summary>
        ''' CStr of a UShort gives decimal text, so ID 1234 becomes "1234", and the ID lists given
        ''' to SVHID must be decimal too.
        ''' </summary>
        Friend VendorID As UShort
        Friend ProductID As UShort
        Friend VersionNumber As UShort
    End Structure

    Public Structure HIDP_CAPS
        Public Usage As Short
        Public UsagePage As Short
        Public InputReportByteLength As Short
        Public OutputReportByteLength As Short
        Public FeatureReportByteLength As Short
        ''' <summary>
        ''' Seventeen Shorts are laid out inline, so the counts that follow fall at their native
        ''' offsets.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=17)> Public Reserved() As Short
        Public NumberLinkCollectionNodes As Short
        Public NumberInputButtonCaps As Short
        Public NumberInputValueCaps As Short
        Public NumberInputDataIndices As Short
        Public NumberOutputButtonCaps As Short
        Public NumberOutputValueCaps As Short
        Public NumberOutputDataIndices As Short
        Public NumberFeatureButtonCaps As Short
        Public NumberFeatureValueCaps As Short
        Public NumberFeatureDataIndices As Short
    End Structure

    '=================================================================================
    'API declarations
    '=================================================================================
    <DllImport("hid.dll", EntryPoint:="HidD_GetAttributes")> _
    Public Shared Function HidD_GetAttributes _
     (ByVal HidDeviceObject As Integer, _
      ByRef Attributes As HIDD_ATTRIBUTES) As Boolean
    End Function

    ''' <summary>
    ''' Fills the Guid passed ByRef; RegisterNotification uses the same GUID to filter arrival and
    ''' removal messages.
    ''' </summary>
    <DllImport("hid.dll", EntryPoint:="HidD_GetHidGuid", SetLastError:=True)> _
    Public Shared Sub HidD_GetHidGuid(ByRef HidGuid As Guid)
    End Sub

    <DllImport("hid.dll", EntryPoint:="HidD_GetAttributes", SetLastError:=True)> _
    Public Shared Function HidD_GetAttributes _
      (ByVal HidDeviceObject As SafeFileHandle, _
       ByRef Attributes As HIDD_ATTRIBUTES) As Boolean
    End Function

    <DllImport("hid.dll", EntryPoint:="HidP_GetCaps")> _
    Public Shared Function HidP_GetCaps _
      (ByVal PreparsedData As IntPtr, _
      ByRef Capabilities As HIDP_CAPS) As Boolean
    End Function
#End Region

End Class
