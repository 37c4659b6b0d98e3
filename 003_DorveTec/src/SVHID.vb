Option Strict Off
Option Explicit On
Imports System
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Win32.SafeHandles

''' <summary>
''' Class Variable Declaration
''' </summary>
''' <remarks>
''' HID制御クラス
''' </remarks>
Public Class SVHID

    '=================================================================================
    ' Module Constant
    ' (not include a parameter constant)
    '=================================================================================

#Region "Module Constant"
    Const APP_NAME As String = "SVHID"                   'アプリケーション名
    Const SOURCE_NAME As String = "SVHID.vb"             'ソース名

#End Region

    '=================================================================================
    ' Module Variable Declaration
    '=================================================================================

#Region "Module Variable Declaration"
    ''' <summary>
    ''' Set only by CheckVenderID to the matched pair, as decimal text. Until a match occurs, the
    ''' value is Nothing.
    ''' </summary>
    Private mVendorID As String                     'Vender ID
    Private mProductID As String                    'Product ID
    ''' <summary>
    ''' Parallel lists: vendor entry i pairs only with product entry i.
    ''' </summary>
    Private mVendorIDList() As String               'Vender IDリスト
    Private mProductIDList() As String              'Product IDリスト
    Private mReportData As ArrayList                'レポートリスト
    Private mDeviceNotificationHandle As IntPtr     'Handle of Device Notification
    ''' <summary>
    ''' -1 marks no open device; Init failure and Close set it.
    ''' </summary>
    Private mHIDHandle As Integer                   'HID Handle

    ''' <summary>
    ''' Reused for every report and sized to the report size + 1, with byte 0 holding the report
    ''' number.
    ''' </summary>
    Public mWriteBuffer() As Byte                   'Write Buffer
    Public mReadBuffer() As Byte                    'Read Buffer
#End Region

    '=================================================================================
    ' Method Description
    '=================================================================================

#Region "Method Description"
    '---------------------------------------------------------------------------------
    ' Method Name   : SVHID
    ' Function      : Constructor
    ' Parameter     : ByVal strVenderIDList – Csv String of Vender ID List
    '                 ByVal strProductIDList – Csv String of Product ID List
    ' Return        : None
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------

    Public Sub New(ByVal strVenderIDList As String, ByVal strProductIDList As String)
        '-------------------------------------------------------------------------
        ' Declare Variable
        '-------------------------------------------------------------------------
        Dim i As Integer

        '-------------------------------------------------------------------------
        ' Set Vender & Product ID
        '-------------------------------------------------------------------------
        ReDim mVendorIDList(strVenderIDList.Split(",").Length - 1)     'Set Vender ID
        ' Both CSV lists are split on commas with no trimming and must have the same number of
        ' entries. The loop runs over the vendor count and indexes the product list at the same
        ' position. Example: "256,4660" with "1,2" gives the pairs (256,1) and (4660,2).
        ReDim mProductIDList(strProductIDList.Split(",").Length - 1)  'Set Product ID
        For i = 0 To mVendorIDList.Length - 1
            mVendorIDList(i) = strVenderIDList.Split(",")(i)
            mProductIDList(i) = strProductIDList.Split(",")(i)
        Next

        ' Starts empty; sizes must be registered through SetReportSize before Read or Write.
        mReportData = New ArrayList()

    End Sub

    '---------------------------------------------------------------------------------
    ' Method Name   : GetVendorID
    ' Function      : Get Vender ID
    ' Parameter     : None
    ' Return        : Vender ID
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Function GetVendorID() As String
        '-------------------------------------------------------------------------
        ' Get Vender ID
        '-------------------------------------------------------------------------
        GetVendorID = mVendorID
    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : GetProduceID
    ' Function      : Get Product ID
    ' Parameter     : None
    ' Return        : Product ID
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Function GetProduceID() As String
        '-------------------------------------------------------------------------
        ' Get Product ID
        '-------------------------------------------------------------------------
        GetProduceID = mProductID
    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : SetReportSize
    ' Function      : レポートサイズ設定
    ' Parameter     : ByVal nReportNo　：レポート番号
    '                 ByVal nReportSize：レポートサイズ
    ' Return        : None
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Sub SetReportSize(ByVal nReportNo As Integer, ByVal nReportSize As Integer)
        '-------------------------------------------------------------------------
        ' Declare Variable
        '-------------------------------------------------------------------------
        Dim objSVHIDReport As SVHIDReport

        '-------------------------------------------------------------------------
        ' Set Report No & Report Size
        '-------------------------------------------------------------------------
        Try
            ' Appends without checking for duplicates. GetReportSize returns the first match, so
            ' registering the same number again has no effect. Exceptions are swallowed.
            objSVHIDReport = New SVHIDReport

            objSVHIDReport.ReportNo = nReportNo         'Set Report No
            objSVHIDReport.ReportSize = nReportSize     'Set Report Size

            mReportData.Add(objSVHIDReport)             'Add data to ArrayList
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Linear search returning the first registered size for the number, or -1 when the number was
    ''' never registered.
    ''' </summary>
    Public Function GetReportSize(ByVal nReportNo As Integer) As Integer
        Dim i As Integer
        For i = 0 To mReportData.Count - 1
            If CType(mReportData.Item(i), SVHIDReport).ReportNo = nReportNo Then
                Return CType(mReportData.Item(i), SVHIDReport).ReportSize
            End If
        Next i
        Return -1
    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : GetHIDConnectStatus
    ' Function      : Get HID Connect Status
    ' Parameter     : None
    ' Return        : SVHIDConstants.HID_CONNECT_STATUS_OK
    '                 SVHIDConstants.HID_CONNECT_STATUS_NG
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Function GetHIDConnectStatus() As Integer
        '-------------------------------------------------------------------------
        ' Get HID Connect Status
        '-------------------------------------------------------------------------
        If mHIDHandle <> -1 Then
            ' The status comes from the handle alone; the device itself is not queried.
            GetHIDConnectStatus = SVHIDConstants.HID_CONNECT_STATUS_OK
        Else
            GetHIDConnectStatus = SVHIDConstants.HID_CONNECT_STATUS_NG
        End If
    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : Init
    ' Function      : Initialize
    ' Parameter     : ByRef strDevicePathName – Device Path Name (OUTPUT)
    ' Return        : -1    : Fail
    '                 Other : Success (HID Handle)
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Function Init(ByRef strDevicePathName As String) As Integer
        '-------------------------------------------------------------------------
        ' Declare Variable
        '-------------------------------------------------------------------------
        Dim SecAttr As FileIO.SECURITY_ATTRIBUTES       'Security Attributes
        ' Walks every present HID interface, opens each one, and keeps the first whose
        ' vendor/product pair appears in the lists. Returns the open handle, or -1.
        ' strDevicePathName ends up holding the path of the last interface examined, whether or
        ' not it matched.
        Dim Index As Integer
        Dim HidGuid As System.Guid
        Dim Attr As Hid.HIDD_ATTRIBUTES
        Dim pStr As IntPtr
        Dim DeviceInfoSet As IntPtr
        Dim nResult As Integer
        Dim lastDevice As Boolean


        '-------------------------------------------------------------------------
        ' Set Members
        '-------------------------------------------------------------------------
        SecAttr.lpSecurityDescriptor = 0
        ' A nonzero bInheritHandle makes the handle inheritable. Len gives 12 here because the
        ' structure has three Integer fields.
        SecAttr.bInheritHandle = -1
        SecAttr.nLength = Len(SecAttr)

        '--------------------------------
        ' true found, false not found
        '--------------------------------
        Dim bRtnValue As Boolean = False

        'Get HID Class GUID
        HidGuid = System.Guid.Empty         'Set empty

        '-------------------------------------------------------------------------
        ' Get HID Class GUID
        '-------------------------------------------------------------------------
        ' Any exception ends the scan with bRtnValue as it stood at that moment. Where hid.dll cannot
        ' be loaded that is at once, and the meter counts as not connected.
        Try
            Hid.HidD_GetHidGuid(HidGuid)
            '-------------------------------------------------------------------------
            ' Get Device Info Set
            '-------------------------------------------------------------------------
            'Get a handle to a device information set for all USB devices with the HID class GUID
            DeviceInfoSet = DeviceManagement.SetupDiGetClassDevs(HidGuid, vbNullString, Nothing, DeviceManagement.DIGCF_PRESENT Or DeviceManagement.DIGCF_DEVICEINTERFACE)

            ' Zero-based ordinal of the interface, passed to SetupDiEnumDeviceInterfaces.
            Index = 0
            '-------------------------------------------------------------------------
            ' Get Disk Path Name
            '-------------------------------------------------------------------------
            Do
                'Set up the device interface data structure
                Dim DevInfoData As DeviceManagement.SP_DEVICE_INTERFACE_DATA
                ' cbSize must be set before the enumeration call.
                DevInfoData.cbSize = Marshal.SizeOf(DevInfoData)

                'Get the device interface information data
                lastDevice = Not DeviceManagement.SetupDiEnumDeviceInterfaces(DeviceInfoSet, IntPtr.Zero, HidGuid, Index, DevInfoData)

                ' The enumeration call returns False once the ordinal passes the last interface.
                If lastDevice Then Exit Do              'All devices scanned

                '----------------------------------------------------------------
                '       DEVICE INTERFACE DETAIL DATA
                '----------------------------------------------------------------
                Dim devInterface As New FileIO.SP_DEVICE_INTERFACE_DETAIL_DATA

                'First pass: Get the required length for the DeviceInterfaceDetailData structure
                DeviceManagement.SetupDiGetDeviceInterfaceDetail(DeviceInfoSet, DevInfoData, IntPtr.Zero, 0, nResult, IntPtr.Zero)

                'Set the size
                devInterface.cbSize = Marshal.SizeOf(devInterface)

                'Allocate memory for the DeviceInterfaceDetailData structure
                pStr = Marshal.AllocHGlobal(nResult)
                ' The header cbSize is 4 + the character size, which is 6 where
                ' SystemDefaultCharSize is 2. Both this value and the ToInt32 offset below assume
                ' a 32-bit process.
                Marshal.WriteInt32(pStr, 4 + Marshal.SystemDefaultCharSize)

                'Retrieve the information from the driver
                DeviceManagement.SetupDiGetDeviceInterfaceDetail(DeviceInfoSet, DevInfoData, pStr, nResult, nResult, IntPtr.Zero)

                'Convert to managed DeviceInterfaceDetailData and return the device path
                Dim SkipBytes As IntPtr = New IntPtr(pStr.ToInt32 + 4)
                ' The path follows the 4-byte cbSize field and is read up to its null terminator.
                ' The first SetupDiGetDeviceInterfaceDetail call only reports the needed buffer
                ' size in nResult.
                strDevicePathName = Marshal.PtrToStringAuto(SkipBytes)

                'Free the memory allocated previously by AllocHGlobal
                Marshal.FreeHGlobal(pStr)

                '----------------------------------------------------------------
                '      END
                '----------------------------------------------------------------

                '-------------------------------------------------------------------------
                ' オープン
                '-------------------------------------------------------------------------
                'Create and open the device
                mHIDHandle = FileIO.CreateFile(strDevicePathName, FileIO.GENERIC_READ Or FileIO.GENERIC_WRITE, FileIO.FILE_SHARE_READ Or FileIO.FILE_SHARE_WRITE, SecAttr, FileIO.OPEN_EXISTING, 0, 0)

                ' An interface that fails to open is skipped; there is no handle to close.
                If mHIDHandle <> FileIO.INVALID_HANDLE_VALUE Then
                    ' Required before HidD_GetAttributes, as noted for HIDD_ATTRIBUTES.
                    Attr.Size = Marshal.SizeOf(Attr)        'Set HIDD Attributes structure size

                    'Get the attributes of the current device
                    If Hid.HidD_GetAttributes(mHIDHandle, Attr) Then
                        '-------------------------------------------------------------------------
                        ' Check Vender/Product ID
                        '-------------------------------------------------------------------------
                        If CheckVenderID(CStr(Attr.VendorID), CStr(Attr.ProductID)) Then    'Check Vender ID
                            ' On a match the handle stays open and the loop exits. The device info
                            ' list is still destroyed after the loop.
                            bRtnValue = True
                            Exit Do
                        Else
                            bRtnValue = False
                            ' A non-matching device is closed before the next interface is tried.
                            FileIO.CloseHandle(mHIDHandle)
                        End If
                    Else
                        bRtnValue = False
                        FileIO.CloseHandle(mHIDHandle)
                    End If
                End If

                ' The loop ends only through Exit Do, because lastDevice is checked at the top of
                ' each pass.
                Index += 1
            Loop Until lastDevice

            '-------------------------------------------------------------------------
            ' Destroy Device InfoList
            '-------------------------------------------------------------------------
            DeviceManagement.SetupDiDestroyDeviceInfoList(DeviceInfoSet)
        Catch ex As Exception

        End Try

        '-------------------------------------------------------------------------
        ' Check Result & Make Return Value
        '-------------------------------------------------------------------------
        If bRtnValue Then
            ' The caller must release this handle through Close.
            Init = mHIDHandle           'Success

        Else
            ' Resetting to -1 makes GetHIDConnectStatus, Write and Read treat the device as
            ' closed.
            mHIDHandle = -1             'Failure
            Init = -1
        End If
    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : CheckVenderID
    ' Function      : Check Vender ID
    ' Parameter     : ByVal strVenderID – Vender ID
    '                 ByVal strProductID – Product ID
    ' Return        : False – Fail
    '                 True  – Success
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Private Function CheckVenderID(ByVal strVenderID As String, ByVal strProductID As String) As Boolean
        '-------------------------------------------------------------------------
        ' Declare Variable
        '-------------------------------------------------------------------------
        Dim i As Integer

        '-------------------------------------------------------------------------
        ' Check Vender ID
        '-------------------------------------------------------------------------
        For i = 0 To mVendorIDList.Length - 1
            ' CStr of a UShort gives decimal text, so list entries must be decimal with no leading
            ' zeros or spaces. Example: a vendor ID of &H100 matches "256" only.
            If mVendorIDList(i).Equals(strVenderID) = True And mProductIDList(i).Equals(strProductID) = True Then
                '-------------------------------------------------------------------------
                ' Set Vender ID
                '-------------------------------------------------------------------------
                mVendorID = strVenderID         'Set Vender ID
                ' Kept for GetVendorID and GetProduceID. When nothing matches, the previous values
                ' remain.
                mProductID = strProductID       'Set Product ID
                CheckVenderID = True            'Check OK
                Exit Function
            End If
        Next i

        CheckVenderID = False

    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : Write
    ' Function      : Write
    ' Parameter     : ByVal nReportNo – レポート番号
    '                 ByVal bBuffer()   – 送信データ(Report No Not included)
    ' Return        : False – Fail
    '                 True – Success
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Overridable Function Write(ByVal nReportNo As Integer, ByVal bBuffer() As Byte) As Boolean
        '-------------------------------------------------------------------------
        ' Declare Variable
        '-------------------------------------------------------------------------
        Dim i As Integer
        ' Sends one output report: byte 0 holds the report number and bytes 1 to size hold
        ' bBuffer. Example: a registered size of 64 gives a 65-byte write.
        Dim nReportSize As Integer
        Dim dwNumberOfBytesWritten As Integer

        '-------------------------------------------------------------------------
        ' Check Status
        '-------------------------------------------------------------------------
        If mHIDHandle = -1 Then
            ' No open device.
            Write = False
            Exit Function
        End If

        '-------------------------------------------------------------------------
        ' Get Report Size
        '-------------------------------------------------------------------------
        nReportSize = GetReportSize(nReportNo)  'Get Report Size

        '-------------------------------------------------------------------------
        ' Set Write Buffer
        '-------------------------------------------------------------------------
        'Clear Write Buffer
        ClearWriteBuffer(nReportSize)

        ' The report number must be 0 to 255, or the conversion to Byte throws OverflowException.
        mWriteBuffer(0) = CType(nReportNo, Byte)        'Set Report No In Buffer Top

        'Set Write Data
        For i = 1 To nReportSize
            ' bBuffer must hold at least the registered size in bytes; any bytes past that size
            ' are not sent.
            mWriteBuffer(i) = bBuffer(i - 1)        'Set Write Data
        Next

        '-------------------------------------------------------------------------
        ' WriteFile
        '-------------------------------------------------------------------------
        Write = FileIO.WriteFile(mHIDHandle, mWriteBuffer(0), (nReportSize + 1), dwNumberOfBytesWritten, 0)

    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : Read
    ' Function      : Read
    ' Parameter     : ByVal nReportNo – レポート番号
    '                 ByRef bBuffer()   – 受信データ(Report No Not included)
    ' Return        : False – Fail
    '                 True – Success
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Overridable Function Read(ByVal nReportNo As Integer, ByRef bBuffer() As Byte) As Boolean
        '-------------------------------------------------------------------------
        ' Declare Variable
        '-------------------------------------------------------------------------
        Dim ReadData As Boolean
        ' Reads one input report and returns it in bBuffer without byte 0, the report number.
        Dim dwNumberOfBytesRead As Integer
        Dim nReportSize As Integer
        Dim i As Integer
        ' All fields are zero. The handle was opened without overlapped flags, so the read waits
        ' until a report arrives.
        Dim ReadOverlapped As FileIO.OVERLAPPED

        '-------------------------------------------------------------------------
        ' Check Status
        '-------------------------------------------------------------------------
        If mHIDHandle = -1 Then
            Read = False            'Failure
            Exit Function
        End If

        '-------------------------------------------------------------------------
        ' Get Report Size
        '-------------------------------------------------------------------------
        nReportSize = GetReportSize(nReportNo)  'Get Report Size

        '-------------------------------------------------------------------------
        ' Set Read Buffer
        '-------------------------------------------------------------------------
        'Clear Read Buffer
        ClearReadBuffer(nReportSize)

        '-------------------------------------------------------------------------
        ' ReadFile
        '-------------------------------------------------------------------------
        ReadData = FileIO.ReadFile(mHIDHandle, mReadBuffer(0), (nReportSize + 1), dwNumberOfBytesRead, ReadOverlapped)

        '-------------------------------------------------------------------------
        ' Make Read Data
        '-------------------------------------------------------------------------
        For i = 0 To nReportSize - 1
            ' The copy runs whether or not ReadFile succeeded, so check the return value before
            ' using bBuffer. bBuffer is never reallocated here; the caller must size it to at
            ' least the registered size.
            bBuffer(i) = mReadBuffer(i + 1)             'Get Read Data
        Next

        '-------------------------------------------------------------------------
        ' Make Return Value
        '-------------------------------------------------------------------------
        Read = ReadData
    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : Close
    ' Function      : クローズ
    ' Parameter     : None
    ' Return        : False：失敗
    '                 True ：成功
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Function Close() As Boolean
        '-------------------------------------------------------------------------
        ' Close Handle
        '-------------------------------------------------------------------------
        Try
            ' Returns False when no device is open, so a second Close also returns False.
            If mHIDHandle <> -1 Then
                FileIO.CloseHandle(mHIDHandle)  'Close Handle
                mHIDHandle = -1                 'Clear Handle
                Close = True                    'Success
            Else
                Close = False                   'Failure
            End If
        Catch ex As Exception
            Close = False                        'Failure
        End Try
    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : RegisterNotification
    ' Function      : Register Notification
    ' Parameter     : ByVal Handler – Handle
    ' Return        : False – Fail
    '                 True  – Success
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Function RegisterNotification(ByVal Handler As IntPtr) As Boolean
        '-------------------------------------------------------------------------
        ' Declare Variable
        '-------------------------------------------------------------------------
        Dim DevBroadcastDeviceInterface As New DeviceManagement.DEV_BROADCAST_DEVICEINTERFACE
        ' Handler is the window that receives device-change messages. The filter is the HID
        ' interface class GUID.
        Dim DevBroadcastDeviceInterfaceBuffer As IntPtr
        Dim Size As Integer
        Dim HidGuid As System.Guid

        'Get HID Class GUID
        HidGuid = System.Guid.Empty     'Set empty
        '-------------------------------------------------------------------------
        ' Get HID Class GUID
        '-------------------------------------------------------------------------
        Try
            Hid.HidD_GetHidGuid(HidGuid)    'Get HID Class GUID
            '-------------------------------------------------------------------------
            ' Get BufferSize
            '-------------------------------------------------------------------------
            Size = Marshal.SizeOf(DevBroadcastDeviceInterface)          'Get BufferSize
            DevBroadcastDeviceInterface.dbcc_size = Size
            DevBroadcastDeviceInterface.dbcc_devicetype = 5
            DevBroadcastDeviceInterface.dbcc_reserved = 0
            DevBroadcastDeviceInterface.dbcc_classguid = HidGuid
            DevBroadcastDeviceInterfaceBuffer = Marshal.AllocHGlobal(Size)              'Get Memory Block
            Marshal.StructureToPtr(DevBroadcastDeviceInterface, DevBroadcastDeviceInterfaceBuffer, True) 'Fill Buffer

            '-------------------------------------------------------------------------
            ' Register Notification
            '-------------------------------------------------------------------------
            mDeviceNotificationHandle = DeviceManagement.RegisterDeviceNotification(Handler, DevBroadcastDeviceInterfaceBuffer, 0) 'Register Notification
            Marshal.PtrToStructure(DevBroadcastDeviceInterfaceBuffer, DevBroadcastDeviceInterface)
            Marshal.FreeHGlobal(DevBroadcastDeviceInterfaceBuffer)

            '-------------------------------------------------------------------------
            ' Check Result & Make Return Value
            '-------------------------------------------------------------------------
            If mDeviceNotificationHandle.ToInt32() = IntPtr.Zero.ToInt32() Then
                ' A zero handle means registration failed. The handle kept here is the one
                ' UnregisterNotification releases.
                RegisterNotification = False            'Failure
            Else
                RegisterNotification = True             'Success
            End If
        Catch ex As Exception
            RegisterNotification = False                'Failure
        End Try
    End Function

    '---------------------------------------------------------------------------------
    ' Method Name   : UnregisterNotification
    ' Function      : Unregister Notification
    ' Parameter     : None
    ' Return        : None
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Sub UnregisterNotification()
        '-------------------------------------------------------------------------
        ' Unregister Notification
        '-------------------------------------------------------------------------
        Try
            ' Releases only the handle from the latest RegisterNotification; an earlier
            ' registration's handle is overwritten by a later call.
            DeviceManagement.UnregisterDeviceNotification(mDeviceNotificationHandle)  'Unregister Notification
        Catch ex As Exception

        End Try
    End Sub

    '---------------------------------------------------------------------------------
    ' Method Name   : ClearWriteBuffer
    ' Function      : Clear Write Buffer
    ' Parameter     : ByVal nReportSize - Report Size(If ReportID found, must add 1)
    ' Return        : None
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Sub ClearWriteBuffer(ByVal nReportSize As Integer)
        ' nReportSize is the highest index, so the buffer holds nReportSize + 1 bytes. Example: 64
        ' gives 65 elements.
        Dim i As Integer

        ' Must run before the Length check below, which would fail on an unallocated buffer.
        If IsNothing(mWriteBuffer) Then             'Buffer unallocated 
            ReDim mWriteBuffer(nReportSize)         'Allocate buffer
        End If

        If mWriteBuffer.Length - 1 <> nReportSize Then     'Buffer size is different 
            ReDim mWriteBuffer(nReportSize)                'Allocate buffer
        End If

        ' A buffer that is reused without reallocation still needs zeroing here.
        For i = 0 To mWriteBuffer.Length - 1
            mWriteBuffer(i) = CByte(0)                  'Write Buffer Clear
        Next

    End Sub

    '---------------------------------------------------------------------------------
    ' Method Name   : ClearReadBuffer
    ' Function      : Clear Read Buffer
    ' Parameter     : ByVal nReportSize - Report Size(If ReportID found, must add 1)
    ' Return        : None
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------
    Public Sub ClearReadBuffer(ByVal nReportSize As Integer)
        ' Same sizing rule as ClearWriteBuffer: nReportSize + 1 bytes, with the report number at
        ' index 0.
        Dim i As Integer

        If IsNothing(mReadBuffer) Then                'Buffer unallocated 
            ReDim mReadBuffer(nReportSize)            'Allocate buffer
        End If

        If mReadBuffer.Length - 1 <> nReportSize Then 'Buffer size is different 
            ReDim mReadBuffer(nReportSize)            'Allocate buffer
        End If

        For i = 0 To mReadBuffer.Length - 1
            mReadBuffer(i) = CByte(0)
        Next

    End Sub
#End Region

End Class
