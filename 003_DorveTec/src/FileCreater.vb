' Turns glucose meter records into a numbered Shift-JIS .DAT file, and declares the Windows
' SetupAPI and device-notification calls used to find device interface paths. MakeDatFile drives
' the export: GetFilePutDirectory supplies the folder from settings, GetDatFileName picks the next
' six-digit name, and each record goes through ConvertLineFeed and then ConvertCsvData before it
' is written. MakeDatFile also stores the form in _frm, which AddLogInfo needs afterwards.
' DeviceManagement.FindDeviceFromGuid lists the present interfaces of a class GUID and fills the
' caller's array with their path strings.
Imports DorveTec.Common
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Public Class FileCreater : Implements IDisposable

    ''' <summary>
    ''' Set only by MakeDatFile, so AddLogInfo dereferences Nothing if it is called before the first
    ''' export.
    ''' </summary>
    Public _frm As frmMain
    ''' <summary>
    ''' Supplies every mark string that ConvertCsvData writes into the output columns.
    ''' </summary>
    Private _MrkControl As MarkDivControl
    Private Const DAT_FILE_EXTENSION As String = ".DAT"
    ''' <summary>
    ''' Digits in an auto-received file name; used both to recognise existing files and to pad new
    ''' names.
    ''' </summary>
    Private Const FILE_NAME_LENGTH As Integer = 6

    Public Sub New()

        _MrkControl = New MarkDivControl
    End Sub

    ''' <summary>
    ''' 機種情報
    ''' ヘッダー情報
    ''' データ数
    ''' 上部情報
    ''' 下部情報
    ''' </summary>
    ''' <returns></returns>
    Public Function MakeDatFile(prmMeterType As String, prmHeader As String, prmTimeBlock As String, prmUpperStr As String, prmLowerStr As String, prmDataCount As String, prmSeq As String, prmDataList As List(Of String), frm As frmMain) As Boolean
        ' Any failure, including an unparsable existing file name, shows a message box and returns
        ' False instead of throwing.
        Try

            _frm = frm

            '読み込みファイルの作成
            Dim strFilePutDirectory As String = GetFilePutDirectory()

            'DATファイルの名前の取得
            Dim strDatFileName As String = GetDatFileName(strFilePutDirectory)

            'ファイルを上書き作成
            Using sw As New StreamWriter(strFilePutDirectory & strDatFileName, False, System.Text.Encoding.GetEncoding("shift_jis"))

                'ヘッダーの書込み
                sw.WriteLine(ConvertLineFeed(prmHeader))

                ' The header line is written first, then one line per record in list order, with
                ' False in the StreamWriter call making each export overwrite its file.
                For intIdx As Integer = 0 To prmDataList.Count - 1

                    'IDX行の取得
                    Dim intIdxData As Integer = intIdx

                    '改行コード変換
                    Dim strIdxData As String = ConvertLineFeed(prmDataList(intIdxData))

                    ' Each record is expected as 4 digits of value, 10 date characters and 2 hex
                    ' flag characters; a record that fails to parse is written as an empty line.
                    Dim strConvertData As String = ConvertCsvData(prmMeterType, intIdxData, strIdxData)

                    'IDX行を書込む
                    sw.WriteLine(strConvertData)

                Next
            End Using

            Return True

        Catch ex As Exception

            MessageBox.Show("MakeDatFile Error：" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 改行コード変換
    ''' </summary>
    ''' <returns></returns>
    Private Function ConvertLineFeed(prmStr As String)

        ' Order matters: "[CR][ETB]" is stripped before "[CR]" is converted so no stray newline is
        ' left, and "[CR][LF]" is replaced before the single markers so the pair yields one
        ' newline rather than two.
        Dim strConvert As String = prmStr.Replace("[CR][ETB]", "").Replace("[CR][LF]", vbNewLine).Replace("[CR]", vbNewLine).Replace("[LF]", vbNewLine).Replace("[ETB]", "")


        Return strConvert
    End Function


    ''' <summary>
    ''' データ配列を1行カンマ区切りに変換
    ''' </summary>
    ''' <returns></returns>
    Private Function ConvertCsvData(prmMeterType As String, prmIdx As Integer, prmRow As String) As String

        Dim strResult As String = ""

        Try
            ' Leading zeros are dropped by the parse, so "0123" becomes 123.
            Dim strWKBGLUCOSE As Integer = Integer.Parse(prmRow.Substring(0, 4))
            ' The ten characters after the value get "20" prepended, making a twelve-character
            ' date-time field.
            Dim strWKDATE As String = "20" & prmRow.Substring(4, 10)
            Dim str16scale As String = prmRow.Substring(14, 2)
            ' The two hex flag characters become an 8-character binary string, e.g. "1A" becomes
            ' 26, then "11010", then "00011010"; Substring(4) is then the low nibble "1010" and
            ' Substring(0, 4) the high nibble "0001".
            Dim str2Scale As String = Right("00000000" & Convert.ToString(Convert.ToInt32(str16scale, 16), 2), 8)

            '以上常測定
            Dim strWKMARK_HYME As String = ""
            Dim blnIsControl As Boolean = False
            Dim blnIsDeleteDiv As Boolean = False
            ' Each flag test passes one nibble and a one-bit mask to MathCalc.BitCalculate and
            ' acts when it returns True.
            If MathCalc.BitCalculate(str2Scale.Substring(4), "0001") Then
                blnIsDeleteDiv = True
            End If

            If MathCalc.BitCalculate(str2Scale.Substring(4), "0010") Then
                blnIsControl = True
            End If

            '計測温度エラー
            If MathCalc.BitCalculate(str2Scale.Substring(4), "0100") Then
                ' The temperature mark is kept only when neither of the two flags above is set,
                ' because the branch below overwrites strWKMARK_HYME otherwise.
                strWKMARK_HYME = _MrkControl.GetTempErrorDiv
            End If

            ' Both flags together produce the combined mark, and either flag alone produces one of
            ' the two single-flag marks as the branches below select.
            If (blnIsDeleteDiv And blnIsControl) Then
                strWKMARK_HYME = _MrkControl.getDeleteAndControl
            Else
                If blnIsDeleteDiv Then
                    strWKMARK_HYME = _MrkControl.GetControlDiv
                ElseIf blnIsControl Then
                    strWKMARK_HYME = _MrkControl.GetDeleteDiv
                End If

            End If

            '食前
            Dim strWKEAT_BEF As String = ""
            If MathCalc.BitCalculate(str2Scale.Substring(4), "1000") Then
                strWKEAT_BEF = _MrkControl.GetMealBef
            End If

            '食後
            Dim strWKEAT_AFT As String = ""
            If MathCalc.BitCalculate(str2Scale.Substring(0, 4), "0001") Then
                strWKEAT_AFT = _MrkControl.GetMealAft
            End If

            '標準
            Dim strWKMARK_MI1 As String = "0"

            '判定が無いタイプ
            If prmMeterType = "GT-7120" Then
                '測定値が10未満の場合
                If strWKBGLUCOSE < 10 Then
                    ' For "GT-7120" the value itself decides the low mark: 7 is written as 10 with
                    ' the low mark, while 10 stays unmarked.
                    strWKBGLUCOSE = 10
                    strWKMARK_MI1 = _MrkControl.GetLoValDiv
                End If

            Else
                '測定値が10以下出る場合
                If MathCalc.BitCalculate(str2Scale.Substring(0, 4), "1000") Then
                    ' For other meters the high-nibble 1000 flag sets the low mark and the value
                    ' is raised to 10 only when it is below 10.
                    strWKMARK_MI1 = _MrkControl.GetLoValDiv
                    If strWKBGLUCOSE < 10 Then
                        strWKBGLUCOSE = 10
                    End If
                End If
            End If

            '判定が無いタイプ
            If prmMeterType = "GT-7120" Then
                '測定値が600より大きい場合
                If strWKBGLUCOSE > 600 Then
                    ' This check runs after the low check, so a high result replaces any low mark;
                    ' 650 is written as 600.
                    strWKMARK_MI1 = _MrkControl.GetHivalDiv
                    strWKBGLUCOSE = 600
                End If
            Else
                '測定値が600以上の場合出る場合
                If MathCalc.BitCalculate(str2Scale.Substring(0, 4), "0100") Then
                    ' For other meters the high-nibble 0100 flag sets the high mark even when the
                    ' value is 600 or less, which stays unchanged.
                    strWKMARK_MI1 = _MrkControl.GetHivalDiv
                    If strWKBGLUCOSE > 600 Then
                        strWKBGLUCOSE = 600
                    End If
                End If
            End If

            ' Filled from the high-nibble 0010 flag, independently of the low and high marks.
            Dim strWKMARK_MI4 As String = ""
            '低血糖
            If MathCalc.BitCalculate(str2Scale.Substring(0, 4), "0010") Then
                strWKMARK_MI4 = _MrkControl.GetHypoDiv
            End If

            ' The seven fields are always in this order and each is followed by a comma, so every
            ' converted line ends with a trailing comma.
            strResult &= strWKBGLUCOSE.ToString & ","
            strResult &= strWKMARK_MI1 & ","
            strResult &= strWKMARK_HYME & ","
            strResult &= strWKDATE & ","
            strResult &= strWKEAT_BEF & ","
            strResult &= strWKEAT_AFT & ","
            strResult &= strWKMARK_MI4 & ","

        Catch ex As Exception

            ' A parse error ends the method here, and the empty strResult is returned.
            MessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " Error " & vbNewLine & ex.Message)

        End Try

        Return strResult
    End Function

    ''' <summary>
    ''' 未使用の一番若い番号をDatファイルに設定
    ''' </summary>
    ''' <param name="prmFilePath"></param>
    ''' <returns></returns>
    Private Function GetDatFileName(prmFilePath As String) As String

        'DIrectory Infomationを作成
        Dim dinfo As DirectoryInfo
        dinfo = New DirectoryInfo(prmFilePath)
        ' Holds the numbers of the existing auto-received files only; other files in the folder
        ' are ignored.
        Dim aryFileName As New List(Of Integer)

        'Directoryにあるファイルのリストを取得
        For Each finfo As FileInfo In dinfo.GetFiles

            'ファイルであれば
            If IsReciveFile(finfo.Name) Then

                'ファイル名が0以上か確認
                Dim refInt As Integer = Integer.Parse(Path.GetFileNameWithoutExtension(finfo.Name))
                ' IsReciveFile has already required six numeric characters, so the parse normally
                ' succeeds.
                aryFileName.Add(Integer.Parse(Path.GetFileNameWithoutExtension(finfo.Name)))
            End If
        Next

        'Datファイルが存在しない場合
        Dim intMaxNum As Integer = 1

        If aryFileName.Count <> 0 Then

            '最大ファイル名取得
            aryFileName.Sort()
            ' The new number is the highest existing one plus one, so gaps are not reused: with
            ' 000001.DAT and 000003.DAT present, the result is 000004.DAT.
            intMaxNum = aryFileName(aryFileName.Count - 1) + 1

        End If

        ' PadLeft keeps names at six digits; an empty folder yields 000001.DAT.
        Return intMaxNum.ToString.PadLeft(FILE_NAME_LENGTH, "0"c) & DAT_FILE_EXTENSION

    End Function

    ''' <summary>
    ''' ファイル名が自動受信ファイル用かどうかを確認する
    ''' </summary>
    ''' <param name="prmFileName"></param>
    ''' <returns></returns>
    Private Function IsReciveFile(ByVal prmFileName As String) As Boolean
        ' The extension is upper-cased first, so ".dat" files are counted too.
        If Path.GetExtension(prmFileName).ToUpper = DAT_FILE_EXTENSION Then
            '拡張子がDAT
            If Path.GetFileNameWithoutExtension(prmFileName).Length = FILE_NAME_LENGTH Then
                '6文字
                If IsNumeric(Path.GetFileNameWithoutExtension(prmFileName)) Then
                    '数値型
                    Return True
                    '6文字の数字.DAT
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 自動受信ファイル用に保存するディレクトリを取得(ディレクトリが存在しない場合は作成)
    ''' </summary>
    ''' <returns></returns>
    Private Function GetFilePutDirectory()
        ' MakeDatFile appends the file name directly to this value, so the setting must end with a
        ' path separator for the file to land inside the folder.
        Dim strDirectory As String = XML.GetValueBySettingConfig("meter", "HidFilePath")

        If Not Directory.Exists(strDirectory) Then

            ' The folder is created when missing, so the export works on first use without manual
            ' setup.
            Directory.CreateDirectory(strDirectory)
        End If

        Return strDirectory
    End Function

    ''' <summary>
    ''' Matches the signature of frmMain.addLog so it can be marshalled through BeginInvoke.
    ''' </summary>
    Delegate Sub AddLog(ByVal p1 As String, p2 As String)
    ''' <summary>
    ''' ログを出力にログ出力を依頼
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    Public Sub AddLogInfo(ByVal p1 As String, p2 As String)
        ' BeginInvoke queues the call on the form's UI thread and returns at once, so a caller on
        ' a worker thread does not wait for the log to be written.
        _frm.BeginInvoke(New AddLog(AddressOf _frm.addLog), p1, p2)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' このコードは、破棄可能なパターンを適切に実装するために Visual Basic によって追加されました。
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The class holds no disposable resources, so Dispose only records that it has run.
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを適切に実装するために Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
Public Class DeviceManagement

    ''' <summary>
    ''' Re-exposes the SVHIDConstants values under this class so callers can reach them with the
    ''' P/Invoke declarations.
    ''' </summary>
    Public Const WM_DEVICECHANGE As Integer = SVHIDConstants.WM_DEVICECHANGE
    Public Const DBT_DEVTYP_DEVICEINTERFACE As Integer = SVHIDConstants.DBT_DEVTYP_DEVICEINTERFACE
    Public Const DIGCF_PRESENT As Integer = SVHIDConstants.DIGCF_PRESENT
    Public Const DIGCF_DEVICEINTERFACE As Integer = SVHIDConstants.DIGCF_DEVICEINTERFACE

    ''' <summary>
    ''' FindDeviceFromGuid passes IntPtr.Zero for the enumerator and the window, so it binds to this
    ''' overload rather than the String one below.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("setupapi.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
    Public Shared Function SetupDiGetClassDevs(ByRef ClassGuid As Guid, ByVal Enumerator As IntPtr, ByVal hwndParent As IntPtr, ByVal Flags As Integer) As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("setupapi.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
    Public Shared Function SetupDiGetClassDevs(ByRef ClassGuid As Guid, ByVal Enumerator As String, ByVal hwndParent As Integer,
                                               ByVal Flags As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Returns False when MemberIndex is past the last interface; FindDeviceFromGuid uses that to
    ''' end its loop.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("setupapi.dll", SetLastError:=True)>
    Public Shared Function SetupDiEnumDeviceInterfaces(ByVal DeviceInfoSet As IntPtr, ByVal DeviceInfoData As IntPtr,
                  ByRef InterfaceClassGuid As Guid, ByVal MemberIndex As Integer,
                  ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("setupapi.dll", SetLastError:=True)>
    Public Shared Function SetupDiDestroyDeviceInfoList(
        ByVal DeviceInfoSet As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' FindDeviceFromGuid calls this twice: first with a null buffer and size 0 to learn
    ''' RequiredSize, then with a buffer of that size to receive the path.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("setupapi.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
    Public Shared Function SetupDiGetDeviceInterfaceDetail(
                ByVal DeviceInfoSet As IntPtr,
                ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA,
                ByVal DeviceInterfaceDetailData As IntPtr,
                ByVal DeviceInterfaceDetailDataSize As Integer,
                ByRef RequiredSize As Integer,
                ByVal DeviceInfoData As IntPtr) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Public Shared Function UnregisterDeviceNotification(ByVal Handle As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' The returned handle is the one later passed to UnregisterDeviceNotification.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
    Public Shared Function RegisterDeviceNotification(ByVal hRecipient As IntPtr, ByVal NotificationFilter As IntPtr, ByVal Flags As Integer) As IntPtr
    End Function

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)>
    Public Structure SP_DEVICE_INTERFACE_DATA
        ''' <summary>
        ''' Must be set to the structure's marshalled size before enumeration, as FindDeviceFromGuid
        ''' does, or the call rejects the structure.
        ''' </summary>
        Friend cbSize As Integer
        Friend InterfaceClassGuid As Guid
        Friend Flags As Integer
        Friend Reserved As IntPtr
    End Structure


    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Unicode)>
    Public Class DEV_BROADCAST_DEVICEINTERFACE_1

        Public dbcc_size As Integer

        Public dbcc_devicetype As Integer

        Public dbcc_reserved As Integer
        ''' <summary>
        ''' The GUID is laid out as 16 raw bytes and the name as a fixed inline 255-character array,
        ''' so the whole broadcast can be marshalled in one copy.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16, ArraySubType:=System.Runtime.InteropServices.UnmanagedType.U1)>
        Public dbcc_classguid As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=255)>
        Public dbcc_name() As Char
    End Class
    <Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)>
    Public Class DEV_BROADCAST_HDR
        ''' <summary>
        ''' These are the three fields that every DEV_BROADCAST structure starts with, so
        ''' dbch_devicetype can be read before choosing a fuller layout.
        ''' </summary>
        Public dbch_size As Integer
        Public dbch_devicetype As Integer
        Public dbch_reserved As Integer
    End Class
    <Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Unicode)>
    Public Class DEV_BROADCAST_DEVICEINTERFACE
        Public dbcc_size As Integer
        Public dbcc_devicetype As Integer
        Public dbcc_reserved As Integer
        Public dbcc_classguid As System.Guid
        ''' <summary>
        ''' A single Short sits where the variable-length name begins, so this layout does not carry
        ''' the full name.
        ''' </summary>
        Public dbcc_name As Short
    End Class

    Friend Function FindDeviceFromGuid(ByVal myGuid As System.Guid, ByRef devicePathName() As String) As Boolean
        Dim deviceInterfaceDetailBuffer As IntPtr
        Dim requiredSize As Integer
        Dim deviceInfoSet As IntPtr
        Dim lastDevice As Boolean
        Dim myDeviceInterfaceData As SP_DEVICE_INTERFACE_DATA
        Dim gotAnyDevice As Boolean
        ' These local values, the standard SetupAPI flags, shadow the class constants; their sum,
        ' &H12, asks for present devices that expose the interface class.
        Const DIGCF_PRESENT As Integer = 2
        Const DIGCF_DEVICEINTERFACE As Integer = &H10

        Try
            deviceInfoSet = SetupDiGetClassDevs(myGuid, System.IntPtr.Zero, System.IntPtr.Zero,
              DIGCF_PRESENT + DIGCF_DEVICEINTERFACE)

            gotAnyDevice = False
            Dim memberIndex As Integer = 0
            ' cbSize is set once before the loop, since each enumeration call fills the same
            ' structure again.
            myDeviceInterfaceData.cbSize = Marshal.SizeOf(myDeviceInterfaceData)

            Do
                If Not SetupDiEnumDeviceInterfaces(deviceInfoSet, System.IntPtr.Zero, myGuid,
                   memberIndex, myDeviceInterfaceData) Then
                    lastDevice = True
                Else
                    SetupDiGetDeviceInterfaceDetail(deviceInfoSet,
                          myDeviceInterfaceData, System.IntPtr.Zero, 0, requiredSize, System.IntPtr.Zero)

                    deviceInterfaceDetailBuffer = Marshal.AllocHGlobal(requiredSize)
                    ' Writes the detail structure's cbSize field: 4 plus the character size on
                    ' 32-bit, e.g. 6 with 2-byte characters, and 8 on 64-bit.
                    Marshal.WriteInt32(deviceInterfaceDetailBuffer, Convert.ToInt32(IIf(IntPtr.Size = 4, 4 + Marshal.SystemDefaultCharSize, 8)))

                    SetupDiGetDeviceInterfaceDetail(deviceInfoSet, myDeviceInterfaceData,
                                       deviceInterfaceDetailBuffer, requiredSize, requiredSize,
                                       System.IntPtr.Zero)

                    ' The path text starts right after the 4-byte cbSize field of the detail
                    ' buffer.
                    Dim pdevicePathName As IntPtr = New IntPtr(deviceInterfaceDetailBuffer.ToInt64 + 4)

                    ' Each path is stored at its enumeration index, so the caller's array must
                    ' have a slot for every present interface.
                    devicePathName(memberIndex) = Marshal.PtrToStringAuto(pdevicePathName)
                    gotAnyDevice = True
                End If

                memberIndex = memberIndex + 1
            Loop Until lastDevice = True

            Return gotAnyDevice
        Catch ex As Exception
            ' The exception is rethrown unchanged, and the Finally block still releases the buffer
            ' and the device list.
            Throw
        Finally
            If (deviceInterfaceDetailBuffer <> System.IntPtr.Zero) Then
                Marshal.FreeHGlobal(deviceInterfaceDetailBuffer)
            End If
            ' SetupDiDestroyDeviceInfoList releases the set opened by SetupDiGetClassDevs, and it
            ' runs both on return and after an exception.
            If (deviceInfoSet <> System.IntPtr.Zero) Then
                SetupDiDestroyDeviceInfoList(deviceInfoSet)
            End If
        End Try
    End Function

End Class
