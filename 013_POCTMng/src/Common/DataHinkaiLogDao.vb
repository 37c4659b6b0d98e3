Namespace Common
''' <summary>
''' Copies quality-control rows from DATA_HINKAI into DATA_HINKAI_LOG.
''' </summary>
Public Class DataHinkaiLogDao
    Inherits BaseDao

#Region "構造体"
    ' 血液品質管理テーブル
    ' PRIMARY KEY (PATIENT_ID,MEAS_DAY,MEAS_TIME)
    Public Class DataHinkai
        Public PatientId As String            ' VARCHAR2(15)   NO   ユーザーID
        Public MeasDay As String              ' VARCHAR2(8)    NO   測定日付(YYYYMMDD)       
        Public MeasTime As String             ' VARCHAR2(4)    NO   測定時刻(hhmm)
        Public Seq As Integer                 ' DECIMAL(1)     NO   測定回数(0=朝食前 1=朝食後 2=昼食前 3=昼食後 4=夕食前 5=夕食後 6=間食前 7=間食後 9=随時)
        Public Glucose As Integer             ' DECIMAL(4)     NO   測定値
        Public Meal As String                 ' VARCHAR2(1)    YES(数値でsave)  食事時間充足(0=未記録 1=充足 2=未充足)
        Public Mark As String                 ' VARCHAR2(1)    YES  実施区分("空欄"=空欄 ",("^"=✕
        Public SaveDay As String              ' VARCHAR2(8)    NO   保存年月日(YYYYMMDD)
        Public Save_Tz As String              ' VARCHAR2(10)   YES  保存タイムソーン
        Public InputFlg As Structures.InputFlgDiv           ' VARCHAR2(1)    YES(保存時1:上書き禁止マーク)  代入区分(0=上書き可 1=上書き禁止)
        Public MeasSeq As String              ' VARCHAR2(1)    YES  測定回数(保存時0～6と9)(""も含む)(0=朝食前 1=朝食後 2=昼食前 3=昼食後 4=夕食前 5=夕食後 6=間食前 7=間食後 9=随時)
        Public SerialNo As String             ' VARCHAR2(16)   YES  バイオセンサーシリアル№
        Public CauseFlg As String             ' VARCHAR2(1)    YES  事由区分
        Public DtRevisionTarget As String     ' VARCHAR2(22)   YES  改訂対象
        Public DtRevisionApply As String      ' VARCHAR2(22)   YES  改訂適用
        Public MealElapsedTime As Integer     ' DECIMAL(4)     YES  食後時間
        Public MeasTz As String               ' VARCHAR2(11)   YES  測定日時(UTC)
        Public HLFlg As String                ' VARCHAR2(1)    YES  パニック区分
        Public MeasUserId As String           ' VARCHAR2(15)   YES  測定実施者
        Public BcrUnitSerial As String        ' VARCHAR2(24)   YES  BCRユニットシリアル№
        Public HostSendFlg As String          ' VARCHAR2(2)    NO   送信フラグ(0:未送信 1:送信中 2:送信済み)
        Public SyncEnTDateTime As String      ' VARCHAR2(16)   YES  連携登録日時(バックアップ復旧後を意味します)
        Public SyncKeyDateTime As String      ' VARCHAR2(17)   YES  連携復旧年月日(バックアップ復旧後を意味します)
        Public DeleteFlg As String = "0"      ' VARCHAR2(1)    NO   削除フラグ(0=有効数値 1=削除)
        Public CauseName As String            ' VARCHAR2(24)   YES  事由名称(CAUSE_FLGが10、890.89.90、ローカルで○○～のマスターが設定されている場合に該当)
        Public SensorLotNo As String          ' VARCHAR2(22)   YES  Lotシリアル(バイオセンサー情報)
        Public RegistDate As String           ' VARCHAR2(8)    YES  登録日(YYYYMMDD)
        Public OrderNo As String              ' VARCHAR2(8)    YES  オーダ番号　オーダマスタCLASS_KINDが0の時、999999
    End Class
#End Region

    ' テーブル名
    Private Const Table As String = "DATA_HINKAI_LOG"

    ' 列セット
    Private DataHinkais As New List(Of DataHinkaiLogDao.DataHinkai)

    Public Function GetAll() As List(Of DataHinkaiLogDao.DataHinkai)
        Return DataHinkais
    End Function
    ''' <summary>
    ''' Keeps a reference to the caller's list, so later changes made through either side are seen
    ''' by both.
    ''' </summary>
    Public Sub SetRecord(ByVal prmHinkais As List(Of DataHinkaiLogDao.DataHinkai))
        DataHinkais = prmHinkais
    End Sub
    ''' <summary>
    ''' An index outside 0..Count-1 throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetRecord(ByVal idx As Integer) As DataHinkaiLogDao.DataHinkai
        Return DataHinkais(idx)
    End Function

    Public Function SelectInsertfromDataHinkaibyOrderNo(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean

        ' INSERT ... SELECT * matches columns by position. Both tables must have the same columns
        ' in the same order, or the statement fails or fills the wrong columns.
        Dim sql = "INSERT INTO DATA_HINKAI_LOG"
        sql &= " SELECT * FROM DATA_HINKAI "
        ' Both ORDER_NO and ORDER_DATE must match. Each call copies the matching rows again;
        ' nothing here looks for rows copied earlier.
        sql &= " WHERE ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
        sql &= " AND ORDER_DATE ='" & EscapeSql(prmOrderDate) & "'"

        Return My.Application.DB.ExecuteSQL(sql)

    End Function
End Class
End Namespace
