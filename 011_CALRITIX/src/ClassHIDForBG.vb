' Finds, opens and talks to HID devices that match one vendor and product ID. Devices are located
' through SetupAPI and hid.dll, and each open handle and interface path is kept in a numbered slot
' table. A host window first passes its handle to hid_register_notification, then hands
' WM_DEVICECHANGE messages to hid_mydevice_notification, which maps an interface path back to a
' slot number. get_new_device_handle fills the first free slot and hid_close empties it; slots run
' from 1 to intMaxList and slot 0 is never used. A report read on a worker thread passes through
' that slot's row of bReceiveBuffer and is raised as HID_receive on the main form's thread through
' BeginInvoke.
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices

Public Class ClassHIDForBG

    ''' <summary>
    ''' Report payload size. Every report buffer is declared with upper bound MY_REPORT_LENGTH, so
    ''' it holds 65 bytes: byte 0 for the report ID and bytes 1 to 64 for data.
    ''' </summary>
    Public Const MY_REPORT_LENGTH As Integer = 64

    ''' <summary>
    ''' One slot per opened device. blEnable marks the slot in use, intHandle is the CreateFile
    ''' handle, and strDeviceName is the interface path that later notifications are matched
    ''' against.
    ''' </summary>
    Structure HIDTable
        Dim blEnable As Boolean
        Dim intHandle As IntPtr
        Dim strDeviceName As String
        Dim RecvThread As System.Threading.Thread
    End Structure

    ''' <summary>
    ''' Compared with the HIDD_ATTRIBUTES vendor and product IDs of each enumerated device in
    ''' get_new_device_handle.
    ''' </summary>
    Private strVenderID As String
    Private strProductID As String
    ''' <summary>
    ''' Set by hid_register_notification; stays zero when registration failed, which
    ''' hid_unregister_notification checks.
    ''' </summary>
    Private DeviceNotificationHandle As IntPtr
    Private intMaxList As Integer
    Private objMainForm As System.Windows.Forms.Form

    Private objHIDDebug As New FormHIDDebugLog

    ''' <summary>
    ''' Indexed 1 to intMaxList after the constructor's ReDim; element 0 exists but no loop visits
    ''' it.
    ''' </summary>
    Private sDevList(0) As HIDTable
    ''' <summary>
    ''' One 65-byte row per slot. hid_gets writes the row on its worker thread and PostRecvEvent
    ''' reads it back on the UI thread, so the row is the hand-off between the two threads.
    ''' </summary>
    Private bReceiveBuffer(0, MY_REPORT_LENGTH) As Byte

    ''' <summary>
    ''' Handlers receive a private copy of the 65-byte report, the slot number it came from, and
    ''' whether ReadFile succeeded (False also when the read thread was aborted).
    ''' </summary>
    Public Delegate Sub HID_receiveEventHandler( _
                                    ByVal bRecvData() As Byte, _
                                    ByVal intTableNo As Integer, _
                                    ByVal blResult As Boolean _
    )

    Public Event HID_receive As HID_receiveEventHandler

    ''' <summary>
    ''' Leaves intMaxList at 0, so every 1-to-intMaxList loop is empty and get_new_device_handle can
    ''' never assign a slot.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal vendor_id As String, _
                ByVal product_id As String, _
                    ByVal intMaxDevNo As Integer, _
                        ByVal objForm As System.Windows.Forms.Form _
    )
        strVenderID = vendor_id
        strProductID = product_id
        intMaxList = intMaxDevNo
        objMainForm = objForm

        ' Arrays get upper bound intMaxDevNo, so with intMaxDevNo = 4 there are slots 0 to 4 and 1
        ' to 4 are used.
        ReDim sDevList(intMaxDevNo)
        ReDim bReceiveBuffer(intMaxDevNo, MY_REPORT_LENGTH)

        Dim i As Integer

        For i = 1 To intMaxList
            sDevList(i).blEnable = False
        Next

        objHIDDebug.Show()
    End Sub

    Public Function hid_register_notification(ByVal win_handle As IntPtr) As Boolean
        'デバイス情報の登録(デバイス通知開始)
        Dim DevBroadcastDeviceInterface As New DEV_BROADCAST_DEVICEINTERFACE
        Dim DevBroadcastDeviceInterfacePtr As IntPtr
        Dim HidGuid As System.Guid = Guid.Empty
        Dim Size As Integer

        Try
            ' The HID class GUID is the notification filter, so only HID interface arrivals and
            ' removals are delivered. Where hid.dll cannot be loaded, registration fails here.
            Hid.HidD_GetHidGuid(HidGuid)

            ' Setup DeviceNotificationFilter 
            Size = Marshal.SizeOf(DevBroadcastDeviceInterface)
            DevBroadcastDeviceInterface.dbcc_size = Size
            DevBroadcastDeviceInterface.dbcc_devicetype = DBT_DEVTYP_DEVICEINTERFACE
            DevBroadcastDeviceInterface.dbcc_reserved = 0
            DevBroadcastDeviceInterface.dbcc_classguid = HidGuid

            ' The filter must sit in unmanaged memory for RegisterDeviceNotification; the block is
            ' freed right after the call returns.
            DevBroadcastDeviceInterfacePtr = Marshal.AllocHGlobal(Size)
            'Marshal.StructureToPtr(x,y,False / True)
            'True の場合、メモリを先に開放（仕様で決められている）
            Marshal.StructureToPtr(DevBroadcastDeviceInterface, DevBroadcastDeviceInterfacePtr, True)
            DeviceNotificationHandle = RegisterDeviceNotification(win_handle, DevBroadcastDeviceInterfacePtr, DEVICE_NOTIFY_WINDOW_HANDLE)
            Marshal.PtrToStructure(DevBroadcastDeviceInterfacePtr, DevBroadcastDeviceInterface)
            Marshal.FreeHGlobal(DevBroadcastDeviceInterfacePtr)

            ' A zero handle means the system refused the registration.
            If DeviceNotificationHandle.ToInt32 = IntPtr.Zero.ToInt32 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub hid_unregister_notification()
        'デバイス通知を終了
        Try
            ' Nothing was registered when hid_register_notification failed (the handle stays zero).
            If DeviceNotificationHandle <> IntPtr.Zero Then
                UnregisterDeviceNotification(DeviceNotificationHandle)       ''開放不適合2008.11.30
            End If

        Catch ex As Exception
            MsgBox("exception : UnregisterDeviceNotification", MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Public Function hid_close(ByVal intTableNo As Integer) As Boolean
        Dim sRet As Boolean

        Try
            ' Out-of-range numbers throw into the Catch below, which shows a message box and
            ' returns False.
            If intTableNo <= 0 Or intTableNo > intMaxList Then
                Throw New System.ApplicationException("HID handle is abnormal.(1)")
            End If

            If sDevList(intTableNo).blEnable = True Then  'ENABLE?
                CloseHandle(sDevList(intTableNo).intHandle)
            End If

            ' The slot is cleared whether or not it was enabled, so closing an empty slot still
            ' succeeds.
            sDevList(intTableNo).blEnable = False
            sDevList(intTableNo).strDeviceName = Nothing
            sDevList(intTableNo).intHandle = -1

            sRet = True

        Catch ex As Exception
            MsgBox("exception : hid_close", MsgBoxStyle.SystemModal)
            sRet = False
        End Try

        Return sRet
        'Success
    End Function

    Public Function get_new_device_handle() As Integer
        'main vid device exec
        'US-100のみ対応可能（デバイスパス内にVID:PIDの情報を持つ）

        Dim Result As Boolean
        Dim Needed As Integer
        Dim DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA
        Dim DeviceInterfaceDetailData As SP_DEVICE_INTERFACE_DETAIL_DATA
        Dim DevicePathName As String
        Dim Security As SECURITY_ATTRIBUTES
        ' Starts invalid so the Catch block closes a handle only if CreateFile has produced one.
        Dim hDevice As Integer = INVALID_HANDLE_VALUE
        Dim NoDataLeft As Boolean
        Dim Attributes As HIDD_ATTRIBUTES
        Dim hid_detected As Boolean
        Dim lpMemberIndex As Integer
        Dim hDeviceInfoSet As IntPtr

        Dim guid As Guid

        Dim intI As Integer
        Dim ret As Boolean

        ' Passed to CreateFile for every device; bInheritHandle True makes the opened handles
        ' inheritable.
        With Security
            .lpSecurityDescriptor = 0
            .bInheritHandle = True
            .nLength = Len(Security)
        End With

        hid_detected = False

        guid = Guid.Empty

        Try
            ' Where hid.dll cannot be loaded, no device is found.
            Hid.HidD_GetHidGuid(guid)

            '_/_/_/ Get handle for HID device.

            '-- Get device info set.
            hDeviceInfoSet = SetupDiGetClassDevs(guid, _
                                       Nothing, _
                                       0, _
                                       (DIGCF_PRESENT Or DIGCF_DEVICEINTERFACE))

            '-- Get detected devices until failing.
            lpMemberIndex = 0

            ' Walks the HID interfaces by index until SetupDiEnumDeviceInterfaces fails, or until
            ' a new matching device is found and kept open.
            Do
                hDevice = INVALID_HANDLE_VALUE

                '-- Initialize size.
                DeviceInterfaceData.cbSize = Marshal.SizeOf(DeviceInterfaceData)

                '-- Get next device data.
                Result = SetupDiEnumDeviceInterfaces(hDeviceInfoSet, _
                                        0, _
                                        guid, _
                                        lpMemberIndex, _
                                        DeviceInterfaceData)

                '-- Fail if get all device data.
                If Result = False Then
                    ' Ends the loop after this pass; lpMemberIndex is still incremented but no
                    ' longer used.
                    NoDataLeft = True
                Else
                    '-- Initialize members.
                    DeviceInterfaceDetailData = New SP_DEVICE_INTERFACE_DETAIL_DATA


                    '-- buffer 取得 (2回呼ぶ)
                    ret = SetupDiGetDeviceInterfaceDetail(hDeviceInfoSet, _
                                       DeviceInterfaceData, _
                                       IntPtr.Zero, _
                                       0, _
                                       Needed, _
                                       IntPtr.Zero)

                    '-- Set size.
                    DeviceInterfaceDetailData.cbSize = Marshal.SizeOf(DeviceInterfaceDetailData)

                    '-- Get actual data. 
                    Dim buffer As IntPtr = Marshal.AllocHGlobal(Needed)
                    ' The detail structure's cbSize must be set inside the raw buffer: 4 bytes for
                    ' the field plus one character, e.g. 6 when the default character size is 2.
                    Marshal.WriteInt32(buffer, 4 + Marshal.SystemDefaultCharSize)
                    ret = SetupDiGetDeviceInterfaceDetail(hDeviceInfoSet, _
                                                   DeviceInterfaceData, _
                                                   buffer, _
                                                   Needed, _
                                                   Needed, _
                                                   IntPtr.Zero)

                    ' The device path string starts right after the 4-byte cbSize field.
                    Dim pDevicePathName As New IntPtr(buffer.ToInt32 + 4)
                    DevicePathName = Marshal.PtrToStringAuto(pDevicePathName)
                    Marshal.FreeHGlobal(buffer)

                    '_/_/_/ Get handle for device or file.

                    '-- Get file handle.
                    hDevice = CreateFile(DevicePathName, _
                                        GENERIC_READ Or GENERIC_WRITE, _
                                        (FILE_SHARE_READ Or FILE_SHARE_WRITE), _
                                        Security, _
                                        OPEN_EXISTING, _
                                        0, _
                                        0)

                    '_/_/_/ Check if fails.
                    'Note: MS KB says invalid handle is -1; non-MS KB gives IntPtr.Zero as error
                    If hDevice = INVALID_HANDLE_VALUE Then
                    Else

                        '_/_/_/ Get attributes of device or file.

                        '-- Initialize size.
                        Attributes.Size = Marshal.SizeOf(Attributes)

                        '-- Retrieves a HIDD_ATTRIBUTES. 
                        Result = Hid.HidD_GetAttributes(hDevice, _
                                                    Attributes)

                        '_/_/_/ Check if fails.
                        If Result = False Then
                            hid_detected = False
                            Result = CloseHandle(hDevice)
                        Else

                            '_/_/_/ Check if my device's vendor ID and product ID.
                            If (Attributes.VendorID = strVenderID) And _
                                (Attributes.ProductID = strProductID) Then

                                'check(0～10) 0:no use 
                                If intChkDeviceList(DevicePathName) = -1 Then
                                    hid_detected = True
                                    Exit Do
                                Else
                                    hid_detected = False
                                    Result = CloseHandle(hDevice)
                                End If
                            Else
                                hid_detected = False
                                Result = CloseHandle(hDevice)
                            End If
                        End If
                    End If
                End If

                lpMemberIndex = lpMemberIndex + 1
            Loop Until NoDataLeft
            '_/_/_/ Clean up.
            SetupDiDestroyDeviceInfoList(hDeviceInfoSet)
            hDeviceInfoSet = IntPtr.Zero
        Catch ex As Exception
            If hDevice <> INVALID_HANDLE_VALUE Then
                CloseHandle(hDevice)
            End If
            hid_detected = False
            ' SetupDiGetClassDevs reports failure as -1, so both zero and -1 are treated as having
            ' no list to destroy.
            If hDeviceInfoSet <> IntPtr.Zero And hDeviceInfoSet <> New IntPtr(-1) Then
                SetupDiDestroyDeviceInfoList(hDeviceInfoSet)
            End If
            OutputLog("ClassHIDForBG", "get_new_device_handle", 1, "exception : get_new_device_handle " & ex.Message)
        End Try

        '_/_/_/ Check if any HID device.
        If hid_detected = True Then

            ' The kept handle goes into the lowest free slot, whose number is returned.
            For intI = 1 To intMaxList
                If sDevList(intI).blEnable = False Then
                    sDevList(intI).blEnable = True
                    sDevList(intI).intHandle = hDevice
                    sDevList(intI).strDeviceName = DevicePathName
                    Return intI
                End If
            Next

            ' With every slot taken, the newly opened handle is closed and -1 is returned as in
            ' the not-found case.
            CloseHandle(hDevice)

            Return -1 'ハンドル取得不成功
        Else
            Return -1 'ハンドル取得不成功
        End If

    End Function

    ''' <summary>
    ''' Returns True and sets TableNo only when the notification names a path held by an enabled
    ''' slot; otherwise TableNo is left unchanged and False is returned.
    ''' </summary>
    Public Function hid_mydevice_notification(ByVal m As System.Windows.Forms.Message, ByRef TableNo As Integer) As Boolean
        ' Receive WM_DEVICECHANGE messages here
        '
        Try
            Dim DevBroadcastDeviceInterface As New DEV_BROADCAST_DEVICEINTERFACE_1
            Dim Dbh As DEV_BROADCAST_HDR = New DEV_BROADCAST_HDR
            Marshal.PtrToStructure(m.LParam, Dbh)

            ' Check if it's a device-interface device.（自分が登録した物）
            If Dbh.dbch_devicetype = DBT_DEVTYP_DEVICEINTERFACE Then

                Dim strName As String
                Dim intWork As Integer
                Dim intDevListNo As Integer

                ' Character count of the path is taken as (dbch_size - 32) / 2 rounded by CInt,
                ' e.g. dbch_size 132 gives 50 characters.
                intWork = CInt((Dbh.dbch_size - 32) / 2)
                ' The dbch_devicetype parameter indicates that the event applies to a device interface.
                ' So the structure in LParam is actually a DEV_BROADCAST_DEVICEINTERFACE structure, 
                ' which begins with a DEV_BROADCAST_HDR.

                DevBroadcastDeviceInterface.dbcc_name = New Char(intWork) {}

                ' Received upon any change to a device.
                ' Two types of DEV_BROADCAST structures are available with differing payloads.
                ' Refer to the relevant structure for more information.
                ' dbch_devicetype: DBT_DEVTYP_DEVICEINTERFACE
                ' dbch_devicetype: DBT_DEVTYP_HANDLE

                Marshal.PtrToStructure(m.LParam, DevBroadcastDeviceInterface)
                ' The array has intWork + 1 elements, but only the first intWork characters become
                ' the name.
                strName = New String(DevBroadcastDeviceInterface.dbcc_name, 0, intWork)

                ' Comparison against slot paths ignores case, so a path differing only in letter
                ' case still maps to its slot.
                intDevListNo = intChkDeviceList(strName)
                If intDevListNo > -1 Then
                    TableNo = intDevListNo
                    Return True
                Else
                    Return False
                End If

            End If
        Catch ex As Exception
            MsgBox("exception : hid_mydevice_notification", MsgBoxStyle.SystemModal)
            Return False
        End Try

        Return False
    End Function


    ''' <summary>
    ''' Returns the first enabled slot whose stored path equals DevicePathName ignoring case;
    ''' disabled slots are never matched even if their old path is still set.
    ''' </summary>
    Private Function intChkDeviceList(ByVal DevicePathName As String) As Integer
        '(1 to n):TableNo, (-1 : no)

        Dim intI As Integer
        Dim intFound As Integer

        intFound = -1  '-1が見つからない

        For intI = 1 To intMaxList
            If sDevList(intI).blEnable = True Then  'ENABLE?
                If String.Compare(DevicePathName, sDevList(intI).strDeviceName, True) = 0 Then
                    'same data,hit
                    intFound = intI
                    Exit For
                End If
            End If
        Next

        Return intFound '(1 to n), (-1 : no)
    End Function

    Public Function hid_puts(ByVal intTableNo As Integer, ByVal buffer() As Byte, ByVal len As Integer) As Boolean
        '---hid write---
        Dim Result As Boolean
        Dim temp_buffer(MY_REPORT_LENGTH) As Byte
        Dim i As Integer
        Dim NumberOfBytesWritten As Integer
        Dim SNO As String

        Try
            ' Any failure looking up the serial label is swallowed so the write still proceeds.
            Try
                SNO = MainForm.sFormControlTable(intTableNo).lblSerialNo.Text
            Catch ex As Exception
                SNO = "Nothing"
            End Try

            ' Negative numbers pass this check but throw on the sDevList index, and the outer
            ' Catch then returns False.
            If intTableNo = 0 Or intTableNo > intMaxList Then
                Return False
            End If

            If sDevList(intTableNo).blEnable = False Then  'ENABLE?
                Return False
            End If

            ' Report ID 0 goes in byte 0. Data is copied from buffer(1) to buffer(len), so
            ' buffer(0) is ignored; a len above 64 throws and returns False.
            temp_buffer(0) = 0
            For i = 1 To len
                temp_buffer(i) = buffer(i)
            Next

            ' The full report of MY_REPORT_LENGTH + 1 bytes is always written, counting the report
            ' ID. Bytes past len stay 0.
            Result = WriteFile(sDevList(intTableNo).intHandle, _
                                    temp_buffer(0), _
                                    MY_REPORT_LENGTH + 1, _
                                    NumberOfBytesWritten, _
                                    0 _
            )

            ' First argument 0 is used for written reports here and 1 for received ones in
            ' PostRecvEvent.
            objHIDDebug.DispText(0, temp_buffer, intTableNo)

            hid_puts = Result
        Catch ex As Exception
            hid_puts = False
        End Try

    End Function

    Public Sub hid_recv_thread_entry(ByVal intTableNo As Integer)
        'Not use
        Try
            If intTableNo > intMaxList Or intTableNo = 0 Then
                Exit Sub
            End If
            If sDevList(intTableNo).blEnable = False Then  'ENABLE?
                Exit Sub
            End If

            ' Handle and slot number travel as one object array because the thread start takes a
            ' single parameter.
            Dim objParam(1) As Object

            objParam(0) = sDevList(intTableNo).intHandle
            objParam(1) = intTableNo

            sDevList(intTableNo).RecvThread = New System.Threading.Thread(AddressOf Me.hid_gets)
            sDevList(intTableNo).RecvThread.Start(objParam)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Performs a single blocking read of up to 65 bytes, stores it in the slot's row, and queues
    ''' PostRecvEvent on the main form's thread.
    ''' </summary>
    Private Sub hid_gets(ByVal objParam() As Object)

        Dim handle As IntPtr
        Dim ol As FileIO.OVERLAPPED
        Dim recvData(MY_REPORT_LENGTH) As Byte
        Dim i As Integer
        Dim intTableNo As Integer
        Dim BytesRead As Integer
        Dim Result As Boolean

        Dim objMyParam() As Object

        Try
            handle = CType(objParam(0), IntPtr)
            intTableNo = objParam(1)

            Result = ReadFile(handle, _
                                recvData(0), _
                                (MY_REPORT_LENGTH + 1), _
                                BytesRead, _
                                ol _
            )

            ' The whole row is overwritten, including bytes past BytesRead.
            For i = 0 To MY_REPORT_LENGTH
                bReceiveBuffer(intTableNo, i) = recvData(i)
            Next

            objMyParam = New Object() {handle, intTableNo, Result}

            '受信イベントをメインスレッドで処理
            objMainForm.BeginInvoke(New RHandler(AddressOf Me.PostRecvEvent), objMyParam)

        Catch ex As Threading.ThreadAbortException
            ' An abort from ThreadAbort or ThreadAbortAll still posts an event, with blResult
            ' False, so listeners learn the read ended.
            objMyParam = New Object() {handle, intTableNo, False}
            objMainForm.BeginInvoke(New RHandler(AddressOf Me.PostRecvEvent), objMyParam)
        End Try

    End Sub

    Private Delegate Sub RHandler(ByVal handle As IntPtr, _
                                    ByVal iBuffNo As Integer, _
                                        ByVal blResult As Boolean _
    )

    ''' <summary>
    ''' Runs on the UI thread. It copies the slot's row into a new array so handlers hold data that
    ''' later reads into the same row cannot overwrite.
    ''' </summary>
    Private Sub PostRecvEvent( _
                                ByVal handle As IntPtr, _
                                    ByVal iBuffNo As Integer, _
                                        ByVal blResult As Boolean _
    )
        Dim temp_buffer(MY_REPORT_LENGTH) As Byte
        Dim i As Integer

        'debug
        For i = 0 To MY_REPORT_LENGTH
            temp_buffer(i) = bReceiveBuffer(iBuffNo, i)
        Next
        objHIDDebug.DispText(1, temp_buffer, iBuffNo)

        RaiseEvent HID_receive(temp_buffer, iBuffNo, blResult)

    End Sub

    ''' <summary>
    ''' Only slots that are enabled and have a thread are aborted, and each aborted hid_gets posts a
    ''' failed HID_receive.
    ''' </summary>
    Public Sub ThreadAbortAll()
        Dim i As Integer

        For i = 1 To intMaxList
            If sDevList(i).blEnable = True Then
                If IsNothing(sDevList(i).RecvThread) = False Then
                    sDevList(i).RecvThread.Abort()
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' There is no range check or Try here, so a slot number outside 0 to intMaxList throws to the
    ''' caller.
    ''' </summary>
    Public Sub ThreadAbort(ByVal intTableNo As Integer)

        If sDevList(intTableNo).blEnable = True Then
            If IsNothing(sDevList(intTableNo).RecvThread) = False Then
                sDevList(intTableNo).RecvThread.Abort()
            End If
        End If

    End Sub

End Class
