' Loads every row of INF_POCT_MASTER into an in-memory list of Record objects and serves them by
' index, by count or as the whole list. The constructor opens a DBCommon connection that load
' queries and Disconnect closes, so the calls run New, then load, then the getters, with
' Disconnect last. load passes the query result to LoadDataTable, which clears the list and
' rebuilds it. When the table is empty it adds one default Record, so index 0 exists after a load
' that succeeds. All getters share the one list, and each load refills it in place.
Option Explicit On

Imports QC.Common
Imports QC.QCCommon
Imports LogLib
Public Class DataInfPOCTMasterDao

#Region "ﾌｨｰﾙﾄﾞ"

    ' クラス名
    Private Const CLASS_NAME As String = "DataInfPOCTMasterDao"

    ''' <summary>
    ''' One list lives for the whole life of the object. LoadDataTable clears and refills it rather
    ''' than replacing it, so a list reference obtained earlier from GetAll shows the rows of the
    ''' next load.
    ''' </summary>
    Private _List As New List(Of Record) '処理ワーキング用
#End Region
    Private _db As DBCommon
    ''' <summary>
    ''' A failed connect is logged to the action log and to OutputLog and then swallowed, so the
    ''' object is still created. If the DBCommon constructor threw, _db stays Nothing, and a later
    ''' load or Disconnect raises NullReferenceException.
    ''' </summary>
    Public Sub New()

        _db = Nothing
        Try

            _db = Nothing

            'DB利用処理
            _db = New DBCommon()

            _db.Connect()

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DB_Connect_Error,
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)
            OutputLog(CLASS_NAME, _
                      "New", _
                      QCCommon.Log_Level.ERROR, _
                      ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the connection opened in New, so call it after the last load.
    ''' </summary>
    Public Sub Disconnect()
        _db.Disconnect()
    End Sub

    '全レコードを取得
    Public Function GetAll() As List(Of Record)
        ' Returns the working list itself, not a copy, so changes the caller makes are also seen
        ' by GetRecord and GetDataCount.
        Return _List
    End Function

    '添字番号指定でレコードを取得
    Public Function GetRecord(ByVal Idx As Integer) As Record
        ' Idx is zero-based. A value outside 0 to GetDataCount - 1 makes the List indexer throw
        ' ArgumentOutOfRangeException, and nothing here catches it.
        Return _List(Idx)
    End Function

    'リスト件数取得
    Public Function GetDataCount() As Integer
        ' After a successful load this is at least 1, because an empty table still yields the
        ' default record.
        Return _List.Count
    End Function

#Region "Public関数"

    ''' <summary>
    ''' Any exception is logged and swallowed, and the list keeps whatever was added before it. If
    ''' prmdt is Nothing, the list stays empty because Clear runs first. If a column is missing, the
    ''' loop stops and only the earlier rows are kept.
    ''' </summary>
    Private Sub LoadDataTable(ByVal prmdt As DataTable)
        Try

            Dim rec As Record
            Dim dr As DataRow
            Dim i As Integer

            'レコードクリア
            _List.Clear()

            'レコードにデータを移送
            rec = New Record
            If prmdt.Rows.Count > 0 Then
                For i = 0 To prmdt.Rows.Count - 1
                    dr = prmdt.Rows(i)
                    ' Each row needs a fresh Record because _List holds references. Reusing one
                    ' object would make every entry show the values of the last row.
                    rec = New Record
                    With rec
                        .ByotoUseKbn = Text.NullConvertZero(dr("BYOTO_USE_KBN"))
                        .MeasUserAuthKbn = Text.NullConvertZero(dr("MEAS_USER_AUTH_KBN"))
                        .MeasUserAllAuthKbn = Text.NullConvertZero(dr("MEAS_USER_ALL_AUTH_KBN"))
                        .MeasNameCheckKbn = Text.NullConvertZero(dr("MEAS_NAME_CHECK_KBN"))
                        .PatientNameCheckKbn = Text.NullConvertZero(dr("PATIENT_NAME_CHECK_KBN"))
                        .NameCheckUseKbn = Text.NullConvertZero(dr("NAME_CHECK_USE_KBN"))
                        .UsePoctUnregist = Text.NullConvertZero(dr("USE_POCT_UNREGIST"))
                        .AlertSameMeasDatetime = Text.NullConvertZero(dr("ALERT_SAME_MEAS_DATETIME"))
                        .AlertHighValueOver = Text.NullConvertZero(dr("ALERT_HIGH_VALUE_OVER"))
                        .AlertLowValueUnder = Text.NullConvertZero(dr("ALERT_LOW_VALUE_UNDER"))
                    End With
                    _List.Add(rec)
                Next
            Else
                'レコード情報
                With rec
                    ' This fallback record for an empty table sets only these six fields to "0".
                    ' MeasNameCheckKbn, PatientNameCheckKbn, NameCheckUseKbn and UsePoctUnregist
                    ' stay Nothing, so callers reading them must allow for that.
                    .ByotoUseKbn = CStr(0)
                    .MeasUserAuthKbn = CStr(0)
                    .MeasUserAllAuthKbn = CStr(0)
                    .AlertSameMeasDatetime = CStr(0)
                    .AlertHighValueOver = CStr(0)
                    .AlertLowValueUnder = CStr(0)
                End With
                _List.Add(rec)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DB_Connect_Error,
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)
            OutputLog(CLASS_NAME, _
                      "LoadDataTable", _
                      QCCommon.Log_Level.ERROR, _
                      ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' There is no error handling here: an exception from GetDataTable reaches the caller, and the
    ''' list keeps its previous contents. The query reads the whole table with no WHERE or ORDER BY,
    ''' so records come in whatever order the database returns them.
    ''' </summary>
    Public Sub load()

        Dim dt As DataTable
        Dim strSql As String = ""

        strSql = "SELECT * FROM INF_POCT_MASTER"

        dt = _db.GetDataTable(strSql)


        'データを設定
        LoadDataTable(dt)

    End Sub
#End Region

#Region "Record"
    ''' <summary>
    ''' Holds one INF_POCT_MASTER row. Each property is a String backed by its own field, with no
    ''' validation or conversion.
    ''' </summary>
    Public Class Record

        Private _ByotoUseKbn As String
        Private _MeasUserAuthKbn As String
        Private _MeasUserAllAuthKbn As String
        Private _MeasNameCheckKbn As String
        Private _PatientNameCheckKbn As String
        Private _NameCheckUseKbn As String
        Private _UsePoctUnregist As String
        Private _AlertSameMeasDatetime As String
        Private _AlertHighValueOver As String
        Private _AlertLowValueUnder As String

        Public Property ByotoUseKbn() As String
            Get
                Return _ByotoUseKbn
            End Get
            Set(ByVal Value As String)
                _ByotoUseKbn = Value
            End Set
        End Property

        Public Property MeasUserAuthKbn() As String
            Get
                Return _MeasUserAuthKbn
            End Get
            Set(ByVal Value As String)
                _MeasUserAuthKbn = Value
            End Set
        End Property

        Public Property MeasUserAllAuthKbn() As String
            Get
                Return _MeasUserAllAuthKbn
            End Get
            Set(ByVal Value As String)
                _MeasUserAllAuthKbn = Value
            End Set
        End Property

        Public Property MeasNameCheckKbn() As String
            Get
                Return _MeasNameCheckKbn
            End Get
            Set(ByVal Value As String)
                _MeasNameCheckKbn = Value
            End Set
        End Property

        Public Property PatientNameCheckKbn() As String
            Get
                Return _PatientNameCheckKbn
            End Get
            Set(ByVal Value As String)
                _PatientNameCheckKbn = Value
            End Set
        End Property

        Public Property NameCheckUseKbn() As String
            Get
                Return _NameCheckUseKbn
            End Get
            Set(ByVal Value As String)
                _NameCheckUseKbn = Value
            End Set
        End Property

        Public Property UsePoctUnregist() As String
            Get
                Return _UsePoctUnregist
            End Get
            Set(ByVal Value As String)
                _UsePoctUnregist = Value
            End Set
        End Property

        Public Property AlertSameMeasDatetime() As String
            Get
                Return _AlertSameMeasDatetime
            End Get
            Set(ByVal Value As String)
                _AlertSameMeasDatetime = Value
            End Set
        End Property

        Public Property AlertHighValueOver() As String
            Get
                Return _AlertHighValueOver
            End Get
            Set(ByVal Value As String)
                _AlertHighValueOver = Value
            End Set
        End Property

        Public Property AlertLowValueUnder() As String
            Get
                Return _AlertLowValueUnder
            End Get
            Set(ByVal Value As String)
                _AlertLowValueUnder = Value
            End Set
        End Property

    End Class
#End Region

End Class
