' Finds the device interfaces registered under a GUID and returns their device paths, and declares
' the SetupAPI and user32 calls plus the WM_DEVICECHANGE constants and broadcast layouts used to
' track devices arriving and leaving. FindDeviceFromGuid opens a device information set, walks it
' by index, and calls SetupDiGetDeviceInterfaceDetail twice per interface: first to learn the
' buffer size, then to fill it. The path text is read from offset 4 of that unmanaged buffer. Each
' buffer is freed inside the loop, and the information set is destroyed in Finally.
Imports System.Runtime.InteropServices

''' <summary>
''' HID通信用クラス
''' </summary>
''' <remarks></remarks>
Friend NotInheritable Class DeviceManagement

    ''' <summary>
    ''' This overload takes the enumerator and parent window as IntPtr and records the Win32 last
    ''' error. FindDeviceFromGuid passes IntPtr.Zero for both, so it binds here.
    ''' </summary>
    <DllImport("setupapi.dll", EntryPoint:="SetupDiGetClassDevs", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SetupDiGetClassDevs(ByRef ClassGuid As System.Guid, ByVal Enumerator As IntPtr, ByVal hwndParent As IntPtr, ByVal Flags As Integer) As IntPtr
    End Function

    <DllImport("setupapi.dll", EntryPoint:="SetupDiGetClassDevs", CharSet:=CharSet.Auto)>
    Public Shared Function SetupDiGetClassDevs(ByRef ClassGuid As System.Guid, ByVal Enumerator As String, ByVal hwndParent As Integer, ByVal Flags As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Returns False once MemberIndex passes the last matching interface, which is how
    ''' FindDeviceFromGuid knows to stop.
    ''' </summary>
    <DllImport("setupapi.dll", EntryPoint:="SetupDiEnumDeviceInterfaces", SetLastError:=True)>
    Public Shared Function SetupDiEnumDeviceInterfaces(ByVal DeviceInfoSet As IntPtr, ByVal DeviceInfoData As IntPtr, ByRef InterfaceClassGuid As System.Guid, ByVal MemberIndex As Integer, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) As Boolean
    End Function

    <DllImport("setupapi.dll", EntryPoint:="SetupDiDestroyDeviceInfoList", SetLastError:=True)>
    Public Shared Function SetupDiDestroyDeviceInfoList(ByVal DeviceInfoSet As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' When called with a null buffer and size 0, it fails but still reports the bytes needed in
    ''' RequiredSize.
    ''' </summary>
    <DllImport("setupapi.dll", EntryPoint:="SetupDiGetDeviceInterfaceDetail", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SetupDiGetDeviceInterfaceDetail(ByVal DeviceInfoSet As IntPtr, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, ByVal DeviceInterfaceDetailData As IntPtr, ByVal DeviceInterfaceDetailDataSize As Integer, ByRef RequiredSize As Integer, ByVal DeviceInfoData As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="UnregisterDeviceNotification")>
    Public Shared Function UnregisterDeviceNotification(ByVal Handle As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' The handle this returns is the one to hand to UnregisterDeviceNotification.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="RegisterDeviceNotification", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function RegisterDeviceNotification(ByVal hRecipient As IntPtr, ByVal NotificationFilter As IntPtr, ByVal Flags As Integer) As IntPtr
    End Function


    ''' <summary>
    ''' Mirrors the native interface record. cbSize must equal Marshal.SizeOf of this structure
    ''' before enumeration, or the API rejects it.
    ''' </summary>
    Friend Structure SP_DEVICE_INTERFACE_DATA
        Friend cbSize As Integer
        Friend InterfaceClassGuid As System.Guid
        Friend Flags As Integer
        Friend Reserved As IntPtr
    End Structure


    ' WndProcのMessage.wParam.ToInt32()にセットされる定数
    Friend Const DBT_DEVICEARRIVAL As Integer = &H8000
    Friend Const DBT_DEVICEREMOVECOMPLETE As Integer = &H8004
    Friend Const DBT_DEVTYP_DEVICEINTERFACE As Integer = 5
    ''' <summary>
    ''' The next three flags select what kind of handle RegisterDeviceNotification is given; 4 asks
    ''' for every interface class instead of one GUID.
    ''' </summary>
    Friend Const DBT_DEVTYP_HANDLE As Integer = 6

    Friend Const DEVICE_NOTIFY_ALL_INTERFACE_CLASSES As Integer = 4
    Friend Const DEVICE_NOTIFY_SERVICE_HANDLE As Integer = 1
    Friend Const DEVICE_NOTIFY_WINDOW_HANDLE As Integer = 0

    Friend Const WM_DEVICECHANGE As Integer = &H219

    'デバイス検索用フラグ
    Friend Const DIGCF_PRESENT As Integer = 2
    ''' <summary>
    ''' FindDeviceFromGuid combines these as 2 Or &amp;H10 = &amp;H12, which limits the set to
    ''' present devices, listed by interface.
    ''' </summary>
    Friend Const DIGCF_DEVICEINTERFACE As Integer = &H10

    ''' <summary>
    ''' Has a fixed 16-byte GUID and a 255-character name, so a broadcast pointer can be marshalled
    ''' into it to read the device path. With the Unicode CharSet each Char is two bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Class DEV_BROADCAST_DEVICEINTERFACE_1
        Public dbcc_size As Integer
        Public dbcc_devicetype As Integer
        Public dbcc_reserved As Integer
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16, arraysubtype:=UnmanagedType.U1)> _
        Public dbcc_classguid() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=255)> Public dbcc_name() As Char
    End Class

    ''' <summary>
    ''' The three fields every broadcast starts with. dbch_devicetype can be checked against
    ''' DBT_DEVTYP_DEVICEINTERFACE before choosing the larger layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Class DEV_BROADCAST_HDR
        Public dbch_size As Integer
        Public dbch_devicetype As Integer
        Public dbch_reserved As Integer
    End Class

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Class DEV_BROADCAST_DEVICEINTERFACE
        Public dbcc_size As Integer
        Public dbcc_devicetype As Integer
        Public dbcc_reserved As Integer
        Public dbcc_classguid As Guid
        ''' <summary>
        ''' A single Short holds just one UTF-16 unit, so Marshal.SizeOf of this class covers the
        ''' fixed fields plus one character.
        ''' </summary>
        Public dbcc_name As Short
    End Class

    ''' <summary>
    ''' Returns True if at least one interface matched. Paths are stored at devicePathName(0), (1)
    ''' and so on, so the caller's array needs an element for every index reached.
    ''' </summary>
    Friend Function FindDeviceFromGuid(ByVal myGuid As System.Guid, ByRef devicePathName() As String) As Boolean

        Dim requiredSize As Integer
        Dim detailDataBuffer As IntPtr
        Dim deviceInfoSet As IntPtr
        Dim lastDevice As Boolean
        Dim deviceFound As Boolean
        Dim memberIndex As Integer
        Dim deviceInterfaceData As SP_DEVICE_INTERFACE_DATA

        Try
            ' Get a handle to the Device Information Set for all devices matching myGuid that are present in the device tree.
            deviceInfoSet = SetupDiGetClassDevs(myGuid, IntPtr.Zero, IntPtr.Zero, (DIGCF_PRESENT Or DIGCF_DEVICEINTERFACE))

            deviceFound = False
            memberIndex = 0

            ' The size has to be set once before the first enumeration call; the same structure is
            ' then reused for every index.
            deviceInterfaceData.cbSize = Marshal.SizeOf(deviceInterfaceData)

            Do
                Dim success As Boolean = SetupDiEnumDeviceInterfaces(deviceInfoSet, _
                                                         IntPtr.Zero, _
                                                         myGuid, _
                                                         memberIndex, _
                                                         deviceInterfaceData)

                ' The first failed enumeration ends the loop, so no index after it is tried.
                If Not success Then
                    lastDevice = True
                Else
                    'Get the buffer size.
                    SetupDiGetDeviceInterfaceDetail(deviceInfoSet, _
                                                    deviceInterfaceData, _
                                                    IntPtr.Zero, _
                                                    0, _
                                                    requiredSize, _
                                                    IntPtr.Zero)

                    'Allocate memory for the SP_DEVICE_INTERFACE_DETAIL_DATA structure using the returned buffer size.
                    detailDataBuffer = Marshal.AllocHGlobal(requiredSize)

                    'Store cbSize in the first bytes of the array. The number of bytes varies with 32- and 64-bit systems.
                    Marshal.WriteInt32(detailDataBuffer, Convert.ToInt32(IIf(IntPtr.Size = 4, 4 + Marshal.SystemDefaultCharSize, 8)))

                    'Call SetupDiGetDeviceInterfaceDetail again.
                    'This time, pass a pointer to DetailDataBuffer and the returned required buffer size.
                    success = SetupDiGetDeviceInterfaceDetail(deviceInfoSet, _
                                                        deviceInterfaceData, _
                                                        detailDataBuffer, _
                                                        requiredSize, _
                                                        requiredSize, _
                                                        IntPtr.Zero)

                    'Skip over cbsize (4 bytes) to get the address of the devicePathName.
                    Dim pdevicePathName As IntPtr = New IntPtr(detailDataBuffer.ToInt64 + 4)

                    'Get the String containing the devicePathName.
                    devicePathName(memberIndex) = Marshal.PtrToStringAuto(pdevicePathName)

                    ' Free the memory allocated for this device.
                    Marshal.FreeHGlobal(detailDataBuffer)
                    ' Resetting to Zero stops the Finally block from freeing this buffer a second
                    ' time.
                    detailDataBuffer = IntPtr.Zero

                    deviceFound = True
                End If
                memberIndex = memberIndex + 1
            Loop Until lastDevice = True

            Return deviceFound
        Catch ex As Exception
            ' Rethrowing keeps the original exception, and Finally still releases the buffer and
            ' the set.
            Throw
        Finally
            If Not (detailDataBuffer = IntPtr.Zero) Then
                ' Free the memory allocated previously by AllocHGlobal.
                Marshal.FreeHGlobal(detailDataBuffer)
            End If

            If Not (deviceInfoSet = IntPtr.Zero) Then
                SetupDiDestroyDeviceInfoList(deviceInfoSet)
            End If
        End Try
    End Function
End Class
