' Caches and writes rows of the INF_POCT_DEVICE table, one row per device serial number. load and
' loadbySerialNo run a SELECT through My.Application.DB and pass the DataTable to LoadDataTable,
' which replaces the in-memory list that GetRecord, GetAll and GetDataCount then read. RegistMeas
' and RegistQc work as upserts: isExist queries by SERIAL_NO, then either an update that changes
' only one of the two sequence columns or a full insert runs. Every statement is built as text
' with single quotes doubled in each value, and the record list is the only state kept apart from
' the database.
Namespace Common
''' <summary>
''' 測定器マスタ
''' </summary>
''' <remarks></remarks>
Public Class DataPOCTDeviceDao
    Inherits BaseDao

    ''' <summary> テーブル件数分のレコードを保持するリスト </summary>
    Private _List As List(Of Record) = New List(Of Record)

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks>テーブル名を設定する。</remarks>
    Public Sub New()

        ' Every statement built in this class takes its table name from _TableName, so setting it
        ' here points all reads and writes at INF_POCT_DEVICE.
        _TableName = "INF_POCT_DEVICE"

    End Sub

    ''' <summary>
    ''' 指定位置のレコードを取得する。
    ''' </summary>
    ''' <returns>指定位置のレコード。範囲外の場合はNothing</returns>
    ''' <remarks></remarks>
    Public Function GetRecord(ByVal i As Integer) As Record

        ' The index is checked against the list filled by the last load or loadbySerialNo, and
        ' before any load the count is 0. For example, after three rows are loaded, GetRecord(2)
        ' returns the third row and GetRecord(3) returns Nothing.
        If i < GetDataCount() Then
            Return _List(i)
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' All取得処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAll() As List(Of Record)
        ' Returns the live list itself, not a copy. Changes a caller makes to it are seen by
        ' GetRecord and GetDataCount, and the next load clears that same list in place.
        Return _List
    End Function
    ''' <summary>
    ''' レコードの件数を取得する。
    ''' </summary>
    ''' <returns>保持しているレコードの件数</returns>
    ''' <remarks>保持しているレコードの件数を返す。</remarks>
    Public Function GetDataCount() As Integer

        Return _List.Count

    End Function

    ''' <summary>
    ''' Datatableのデータをコレクションへ設定する。
    ''' </summary>
    ''' <param name="prmdt">変換対象のDatatable。</param>
    ''' <remarks>
    ''' Datatableから取得したデータをパラメータに設定する。
    ''' </remarks>
    Private Sub LoadDataTable(ByVal prmdt As DataTable)

        Dim Rec As Record
        Dim row As DataRow

        ' Clearing first makes each load replace the cached rows rather than add to them; a result
        ' with no rows leaves the list empty.
        _List.Clear()
        For i = 0 To prmdt.Rows.Count - 1

            row = prmdt.Rows(i)
            Rec = New Record()
            With Rec
                'シリアル番号
                .SerialNo = CStr(NullConvertNothing(row("SERIAL_NO")))
                '製品コード
                .ProductCode = CStr(NullConvertNothing(row("PRODUCT_CD")))
                '機器名称
                .DeviceName = CStr(NullConvertNothing(row("DEVICE_NAME")))
                '最終測定番号
                .LastMeasSeq = CStr(NullConvertNothing(row("LAST_MEAS_SEQ")))
                'QC最終測定番号
                .LastQcMeasSeq = CStr(NullConvertNothing(row("LAST_QC_MEAS_SEQ")))
                '最終ダウンロード
                .LastDownLoad = CStr(NullConvertNothing(row("LAST_DOWNLOAD")))
                '使用期限
                .UseEndDate = CStr(NullConvertNothing(row("USE_END_DATE")))
                '更新日付
                .UpdateDate = CStr(NullConvertNothing(row("UPDATE_DATE")))

            End With

            _List.Add(Rec)

        Next i

    End Sub
    ''' <summary>
    ''' 測定の登録
    ''' </summary>
    ''' <param name="prmRec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RegistMeas(prmRec As Record) As Boolean
        ' Upsert for measurement data. An existing serial gets updateMeas, which rewrites
        ' LAST_MEAS_SEQ and leaves LAST_QC_MEAS_SEQ as stored. A new serial gets insert, which
        ' writes both sequence columns from prmRec.
        If isExist(prmRec) Then '存在する場合
            updateMeas(prmRec)
        Else '存在しない場合
            insert(prmRec)
        End If

        ' The result is True on every path that returns; a failure inside the called methods is
        ' not turned into False here.
        Return True
    End Function
    ''' <summary>
    ''' QCの登録
    ''' </summary>
    ''' <param name="prmRec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RegistQc(prmRec As Record) As Boolean
        ' Mirror of RegistMeas for QC data. An existing serial gets updateQc, so LAST_QC_MEAS_SEQ
        ' changes and LAST_MEAS_SEQ keeps its stored value.
        If isExist(prmRec) Then '存在する場合
            updateQc(prmRec)
        Else '存在しない場合
            insert(prmRec)
        End If
        Return True
    End Function
    ''' <summary>
    ''' 登録対象が存在するか
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isExist(rec As Record) As Boolean
        Dim sql As String
        Dim dt As DataTable
        sql = "SELECT * FROM  " + _TableName
        ' Single quotes in the serial are doubled so the value stays inside the SQL string
        ' literal; for example, AB'1 is sent as 'AB''1'. Every other statement in the class quotes
        ' its values the same way.
        sql = sql + " WHERE SERIAL_NO ='" + Replace(rec.SerialNo, "'", "''") + "'"
        dt = My.Application.DB.GetDataTable(sql)

        ' Any matching row counts as existing; the contents of the row are not read.
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' QC更新
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <remarks></remarks>
    Private Sub updateQc(rec As Record)

        Dim sql As String = ""
        ' SERIAL_NO appears only in the WHERE clause, so the key is never changed. Every other
        ' column except LAST_MEAS_SEQ is overwritten with the value from prmRec.
        sql = "UPDATE " + _TableName + " SET "
        sql = sql + "  PRODUCT_CD ='" + Replace(rec.ProductCode, "'", "''") + "'"
        sql = sql + ", DEVICE_NAME='" + Replace(rec.DeviceName, "'", "''") + "'"
        sql = sql + ", LAST_QC_MEAS_SEQ='" + Replace(rec.LastQcMeasSeq, "'", "''") + "'"
        sql = sql + ", LAST_DOWNLOAD='" + Replace(rec.LastDownLoad, "'", "''") + "'"
        sql = sql + ", USE_END_DATE='" + Replace(rec.UseEndDate, "'", "''") + "'"
        sql = sql + ", UPDATE_DATE='" + Replace(rec.UpdateDate, "'", "''") + "'"
        sql = sql + "WHERE SERIAL_NO ='" + Replace(rec.SerialNo, "'", "''") + "'"

        My.Application.DB.ExecuteSQL(sql)

    End Sub
    ''' <summary>
    ''' 測定値更新
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <remarks></remarks>
    Private Sub updateMeas(rec As Record)

        Dim sql As String = ""
        ' Same SET list as updateQc, except that LAST_MEAS_SEQ takes the place of
        ' LAST_QC_MEAS_SEQ, so a measurement update never changes the QC sequence.
        sql = "UPDATE " + _TableName + " SET "
        sql = sql + "  PRODUCT_CD ='" + Replace(rec.ProductCode, "'", "''") + "'"
        sql = sql + ", DEVICE_NAME='" + Replace(rec.DeviceName, "'", "''") + "'"
        sql = sql + ", LAST_MEAS_SEQ='" + Replace(rec.LastMeasSeq, "'", "''") + "'"
        sql = sql + ", LAST_DOWNLOAD='" + Replace(rec.LastDownLoad, "'", "''") + "'"
        sql = sql + ", USE_END_DATE='" + Replace(rec.UseEndDate, "'", "''") + "'"
        sql = sql + ", UPDATE_DATE='" + Replace(rec.UpdateDate, "'", "''") + "'"
        sql = sql + "WHERE SERIAL_NO ='" + Replace(rec.SerialNo, "'", "''") + "'"

        My.Application.DB.ExecuteSQL(sql)

    End Sub
    ''' <summary>
    ''' レコード追加
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <remarks></remarks>
    Private Sub insert(rec As Record)

        Dim sql As String = ""
        ' Writes all eight columns. A first registration through RegistMeas therefore also stores
        ' whatever LastQcMeasSeq prmRec holds, and a first RegistQc likewise stores its
        ' LastMeasSeq.
        sql = "INSERT INTO " + _TableName + " ("
        sql = sql + " SERIAL_NO"
        sql = sql + ", PRODUCT_CD"
        sql = sql + ", DEVICE_NAME"
        sql = sql + ", LAST_MEAS_SEQ"
        sql = sql + ", LAST_QC_MEAS_SEQ"
        sql = sql + ", LAST_DOWNLOAD"
        sql = sql + ", USE_END_DATE"
        sql = sql + ", UPDATE_DATE"
        sql = sql + " ) VALUES ("
        sql = sql + "'" + Replace(rec.SerialNo, "'", "''") + "'"
        sql = sql + ",'" + Replace(rec.ProductCode, "'", "''") + "'"
        sql = sql + ",'" + Replace(rec.DeviceName, "'", "''") + "'"
        sql = sql + ",'" + Replace(rec.LastMeasSeq, "'", "''") + "'"
        sql = sql + ",'" + Replace(rec.LastQcMeasSeq, "'", "''") + "'"
        sql = sql + ",'" + Replace(rec.LastDownLoad, "'", "''") + "'"
        sql = sql + ",'" + Replace(rec.UseEndDate, "'", "''") + "'"
        sql = sql + ",'" + Replace(rec.UpdateDate, "'", "''") + "'"
        sql = sql + " ) "

        My.Application.DB.ExecuteSQL(sql)

    End Sub
    ''' <summary>
    ''' 検索する。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub load()

        Dim dt As DataTable
        Dim sql As String = ""

        sql = "SELECT * FROM " + _TableName
        ' Ordering by SERIAL_NO makes GetRecord positions follow serial order: index 0 is the
        ' lowest serial as the database sorts it.
        sql += " ORDER BY SERIAL_NO"

        dt = My.Application.DB.GetDataTable(sql)

        LoadDataTable(dt)

    End Sub
    ''' <summary>
    ''' SerialNoの条件で検索する。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub loadbySerialNo(SerialNo As String)

        Dim dt As DataTable
        Dim sql As String = ""

        sql = "SELECT * FROM " + _TableName
        ' Uses the same LoadDataTable as load, so the whole cache is replaced by only the rows for
        ' this serial, or by nothing when the serial is absent.
        sql = sql + " WHERE SERIAL_NO='" + Replace(SerialNo, "'", "''") + "'"

        dt = My.Application.DB.GetDataTable(sql)

        LoadDataTable(dt)

    End Sub
    ''' <summary>
    ''' Serialで削除
    ''' </summary>
    ''' <param name="SelectSerial"></param>
    ''' <remarks></remarks>
    Public Function DeleteBySerial(ByVal SelectSerial As String) As Boolean
        Dim sql As String = ""
        sql = "DELETE FROM  " + _TableName
        sql = sql + " WHERE SERIAL_NO= '" + Replace(SelectSerial, "'", "''") + "'"
        ' Returns whatever ExecuteSQL reports. The cached list is not touched, so GetRecord can
        ' still return the deleted row until the next load.
        Return My.Application.DB.ExecuteSQL(sql)
    End Function

    ''' <summary>
    ''' テーブルの各フィールド値を保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Record

        ''' <summary>
        ''' シリアル番号
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SerialNo() As String
            Get
                Return _SerialNo
            End Get
            Set(ByVal Value As String)
                _SerialNo = Value
            End Set
        End Property
        ''' <summary>
        ''' Record carries one table row as plain strings with no validation. LoadDataTable produces
        ''' these objects, and RegistMeas, RegistQc and the SQL builders read them.
        ''' </summary>
        Private _SerialNo As String

        ''' <summary>
        ''' 製品コード
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProductCode() As String
            Get
                Return _ProductCode
            End Get
            Set(ByVal Value As String)
                _ProductCode = Value
            End Set
        End Property
        Private _ProductCode As String

        ''' <summary>
        ''' 機器名称
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DeviceName() As String
            Get
                Return _DeviceName
            End Get
            Set(ByVal Value As String)
                _DeviceName = Value
            End Set
        End Property
        Private _DeviceName As String

        ''' <summary>
        ''' 最終測定番号
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property LastMeasSeq() As String
            Get
                Return _LastMeasSeq
            End Get
            Set(ByVal Value As String)
                _LastMeasSeq = Value
            End Set
        End Property
        Private _LastMeasSeq As String
        ''' <summary>
        ''' QC最終測定番号
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property LastQcMeasSeq() As String
            Get
                Return _LastQcMeasSeq
            End Get
            Set(ByVal Value As String)
                _LastQcMeasSeq = Value
            End Set
        End Property
        Private _LastQcMeasSeq As String
        ''' <summary>
        ''' 最終ダウンロード
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property LastDownLoad() As String
            Get
                Return _LastDownLoad
            End Get
            Set(ByVal Value As String)
                _LastDownLoad = Value
            End Set
        End Property
        Private _LastDownLoad As String

        ''' <summary>
        ''' 使用期限
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property UseEndDate() As String
            Get
                Return _UseEndDate
            End Get
            Set(ByVal Value As String)
                _UseEndDate = Value
            End Set
        End Property
        Private _UseEndDate As String


        ''' <summary>
        ''' 更新日付
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property UpdateDate() As String
            Get
                Return _UpdateDate
            End Get
            Set(ByVal Value As String)
                _UpdateDate = Value
            End Set
        End Property
        Private _UpdateDate As String


    End Class

End Class
End Namespace
