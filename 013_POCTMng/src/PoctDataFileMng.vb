''' <summary>
''' 測定データファイル管理クラス
''' </summary>
''' <remarks>
''' The meter programs leave their NNNNNN.DAT files in the folders SMBG.config names in section poct:
''' BGHidPath (HID glucose), BGHidQCPath (HID QC), RFIDPath (RFID glucose), RFIDQcPath (RFID QC). The
''' folder a file lies in gives its FileType. A file once read is moved to the matching *LogPath folder
''' (BGHidLogPath, BGHidQcLogPath, RFIDLogPath, RFIDQcLogPath), so that it is not read again.
''' LoadPoctData / LoadQcData read a file the way the start hands it on to the review windows.
''' </remarks>
Public Class PoctDataFileMng

    Private Const CLASS_NAME As String = "PoctDataFileMng"
    Private Const DAT_FILE_EXTENSION As String = ".DAT"
    Private Const FILE_NAME_LENGTH As Integer = 6

    ''' <summary>
    ''' 測定データファイルの種類
    ''' </summary>
    Public Enum FileType
        HidDat      'HID 血糖データ
        RFidDat     'RFID 血糖データ
        HidQcDat    'HID QCデータ
        RFidQcDat   'RFID QCデータ
    End Enum

    ''' <summary>
    ''' 受信ファイル1件
    ''' </summary>
    Public Class DataFile
        Public FilePath As String
        Public Type As FileType
    End Class

    ''' <summary>
    ''' 種類ごとの受信フォルダ（SMBG.config poct のキー）
    ''' </summary>
    Private Shared Function GetPathKey(ByVal prmFileType As FileType) As String
        Select Case prmFileType
            Case FileType.HidDat
                Return "BGHidPath"
            Case FileType.HidQcDat
                Return "BGHidQCPath"
            Case FileType.RFidDat
                Return "RFIDPath"
            Case Else
                Return "RFIDQcPath"
        End Select
    End Function

    ''' <summary>
    ''' 種類ごとの読込済フォルダ（SMBG.config poct のキー）
    ''' </summary>
    Private Shared Function GetLogPathKey(ByVal prmFileType As FileType) As String
        Select Case prmFileType
            Case FileType.HidDat
                Return "BGHidLogPath"
            Case FileType.HidQcDat
                Return "BGHidQcLogPath"
            Case FileType.RFidDat
                Return "RFIDLogPath"
            Case Else
                Return "RFIDQcLogPath"
        End Select
    End Function

    ''' <summary>
    ''' 設定のフォルダ（相対パスはプログラムのフォルダから）
    ''' </summary>
    Private Shared Function GetDirectory(ByVal prmKey As String) As String
        Dim strDir As String = Common.XML.GetValueBySettingConfig("poct", prmKey) & ""
        If strDir = String.Empty Then
            Return String.Empty
        End If
        Return System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strDir)
    End Function

    ''' <summary>
    ''' 受信フォルダにある未読込の測定データファイル（種類の順、各フォルダ内はファイル番号の順）
    ''' </summary>
    Public Shared Function GetDataFileList() As List(Of DataFile)
        Dim lstFile As New List(Of DataFile)

        For Each type As FileType In New FileType() {FileType.HidDat, FileType.RFidDat, FileType.HidQcDat, FileType.RFidQcDat}
            Dim strDir As String = GetDirectory(GetPathKey(type))
            If strDir = String.Empty OrElse Not System.IO.Directory.Exists(strDir) Then
                Continue For
            End If

            Dim lstName As New List(Of String)
            For Each strFile As String In System.IO.Directory.GetFiles(strDir)
                If IsDataFile(strFile) Then
                    lstName.Add(strFile)
                End If
            Next
            lstName.Sort(Function(a, b) Integer.Parse(System.IO.Path.GetFileNameWithoutExtension(a)).CompareTo(Integer.Parse(System.IO.Path.GetFileNameWithoutExtension(b))))

            For Each strFile As String In lstName
                lstFile.Add(New DataFile With {.FilePath = strFile, .Type = type})
            Next
        Next

        Return lstFile
    End Function

    ''' <summary>
    ''' 6桁の数字.DAT であるか
    ''' </summary>
    Private Shared Function IsDataFile(ByVal prmFileName As String) As Boolean
        If System.IO.Path.GetExtension(prmFileName).ToUpper() <> DAT_FILE_EXTENSION Then Return False
        Dim strName As String = System.IO.Path.GetFileNameWithoutExtension(prmFileName)
        Return strName.Length = FILE_NAME_LENGTH AndAlso strName.All(Function(c) Char.IsDigit(c))
    End Function

    ''' <summary>
    ''' オーダー（バーコード）モードか（INF_MASTER.BAR_CORD_ID = "1"）
    ''' </summary>
    Public Shared Function IsOrderMode() As Boolean
        Using dao As New Common.DataMasterDao
            dao.Load()
            Return dao.GetRecord(0).BarCordId = "1"
        End Using
    End Function

    ''' <summary>
    ''' 血糖データファイルを読み込み、DBと照合する（オーダーモードではオーダーとして）
    ''' </summary>
    ''' <param name="prmFile">血糖データファイル（HidDat / RFidDat）</param>
    ''' <returns>読み込んだデータ（読めなければ Nothing）</returns>
    Public Shared Function LoadPoctData(ByVal prmFile As DataFile) As POCTDataDao
        Dim dao As New POCTDataDao
        If IsOrderMode() Then
            If Not dao.LoadOrder(prmFile.FilePath, prmFile.Type) Then Return Nothing
            dao.ConvertOrderDataUnitWithDB(prmFile.Type)
        Else
            If Not dao.Load(prmFile.FilePath, prmFile.Type) Then Return Nothing
            dao.ConvertBGDataUnitWithDB(prmFile.Type)
        End If
        Return dao
    End Function

    ''' <summary>
    ''' QCデータファイルを読み込み、DATA_QC に登録する
    ''' </summary>
    ''' <param name="prmFile">QCデータファイル（HidQcDat / RFidQcDat）</param>
    ''' <returns>読み込んだデータ（読めなければ Nothing）</returns>
    Public Shared Function LoadQcData(ByVal prmFile As DataFile) As POCTQCDao
        Dim dao As New POCTQCDao
        If Not dao.Load(prmFile.FilePath, prmFile.Type) OrElse Not dao.ConvertQCDataUnitWithDB(prmFile.Type) Then
            Return Nothing
        End If
        Using qcDao As New Common.DataQCDataDao
            If Not qcDao.Regist(dao.GetRegistData()) Then Return Nothing
        End Using
        Return dao
    End Function

    ''' <summary>
    ''' 読み込んだファイルを読込済フォルダへ移す（読込済フォルダの設定がなければ削除する）
    ''' </summary>
    Public Shared Sub MoveToLog(ByVal prmFile As DataFile)
        Try
            Dim strLogDir As String = GetDirectory(GetLogPathKey(prmFile.Type))
            If strLogDir = String.Empty Then
                System.IO.File.Delete(prmFile.FilePath)
                Return
            End If

            System.IO.Directory.CreateDirectory(strLogDir)
            Dim strDest As String = System.IO.Path.Combine(strLogDir, Now.ToString("yyyyMMddHHmmss") & "_" & System.IO.Path.GetFileName(prmFile.FilePath))
            System.IO.File.Move(prmFile.FilePath, strDest)
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.POCT_ACTION, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, " FilePath:" & prmFile.FilePath)
        End Try
    End Sub

End Class
