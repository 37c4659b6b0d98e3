Namespace Common
''' <summary>
''' オーダ情報
''' </summary>
''' <remarks></remarks>
Public Class DataOrderDao
    Inherits BaseDao


    ''' <summary>
    ''' 完了フラグOFF
    ''' </summary>
    ''' <remarks></remarks>
    Public Const DefCompleteStatusOff As String = "0"

    ''' <summary>
    ''' 完了フラグON
    ''' </summary>
    ''' <remarks></remarks>
    Public Const DefCompleteStatusOn As String = "1"

    ''' <summary>
    ''' 登録区分：受信
    ''' </summary>
    ''' <remarks></remarks>
    Public Const DefRegistKbn As String = "0"

    ''' <summary>
    ''' 登録区分：受診
    ''' </summary>
    ''' <remarks></remarks>
    Public Const DefRegistKbnOn As String = "1"

    Private _List As New List(Of Record)


    ''' <summary>
    ''' Both checks below build their SQL from _TableName, so the name must be set here before
    ''' either runs. Every instance targets DATA_ORDER.
    ''' </summary>
    Public Sub New()
        _TableName = "DATA_ORDER"
    End Sub

    ''' <summary>
    ''' オーダが存在するか(検体測定Noのみで検索)
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsExistsOrderId(ByVal prmOrderNo As String) As Boolean
        ' Matches on ORDER_NO alone, across all dates and terminals. Any exception is passed on
        ' to the caller, so a failed lookup is not read as a missing order.
        Try

            Dim strSQL As String = ""
            ' Quote doubling keeps the order number inside the literal: A'1 becomes A''1.
            strSQL = "SELECT * FROM " & _TableName & " WHERE ORDER_NO ='" & Replace(prmOrderNo, "'", "''") & "'"

            _List.Clear()
            Dim tbl As DataTable = DB.GetDataTable(strSQL)
            ' Whole rows are fetched, but only whether at least one came back is used.
            If tbl.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' オーダNoは存在するが、別の日付のオーダが存在するか
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsExistsAlertOtherMeasDate(ByVal prmOrderNo As String _
                                               , ByVal prmOrderDate As String) As Boolean
        ' True only when the order number exists under a date other than prmOrderDate. No order at
        ' all, or orders only on that date, give False; any exception is passed on to the caller.
        Try
            Dim strSQL As String = ""
            strSQL = "SELECT * FROM " & _TableName & ""

            strSQL += " WHERE "
            strSQL += "  ORDER_NO ='" & Replace(prmOrderNo, "'", "''") & "'"
            ' The comparison is on stored text, so prmOrderDate must use the same format as
            ' ORDER_DATE; the same day written another way counts as another date. Rows whose
            ' ORDER_DATE is NULL never match, because <> against NULL is not true in SQL.
            strSQL += " AND ORDER_DATE <> '" & Replace(prmOrderDate, "'", "''") & "'"

            _List.Clear()
            Dim tbl As DataTable = DB.GetDataTable(strSQL)
            If tbl.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Holds one order row as plain properties. Every field is a String, including the status and
    ''' registration codes compared against the "0" and "1" constants above.
    ''' </summary>
    Public Class Record

        ''' <summary>
        ''' オーダーNO
        ''' </summary>
        ''' <remarks></remarks>
        Public Property OrderNo() As String
            Get
                Return _OrderNo
            End Get
            Set(ByVal value As String)
                _OrderNo = value
            End Set
        End Property
        Dim _OrderNo As String

        ''' <summary>
        ''' 検体測定日
        ''' </summary>
        ''' <remarks></remarks>
        Public Property OrderDate() As String
            Get
                Return _OrderDate
            End Get
            Set(ByVal value As String)
                _OrderDate = value
            End Set
        End Property
        Dim _OrderDate As String

        ''' <summary>
        ''' 患者管理コード
        ''' </summary>
        ''' <remarks></remarks>
        Public Property PatientId() As String
            Get
                Return _PatientId
            End Get
            Set(ByVal value As String)
                _PatientId = value
            End Set
        End Property
        Dim _PatientId As String

        ''' <summary>
        ''' オーダー発行状態
        ''' </summary>
        ''' <remarks></remarks>
        Public Property OrderStatus() As String
            Get
                Return _OrderStatus
            End Get
            Set(ByVal value As String)
                _OrderStatus = value
            End Set
        End Property
        Dim _OrderStatus As String

        ''' <summary>
        ''' タイムゾーン
        ''' </summary>
        ''' <remarks></remarks>
        Public Property OrderTz() As String
            Get
                Return _OrderTz
            End Get
            Set(ByVal value As String)
                _OrderTz = value
            End Set
        End Property
        Dim _OrderTz As String

        ''' <summary>
        ''' 完了フラグ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CompleteStatus() As String
            Get
                Return _CompleteStatus
            End Get
            Set(ByVal value As String)
                _CompleteStatus = value
            End Set
        End Property
        Dim _CompleteStatus As String

        ''' <summary>
        ''' 最終アクセス日時
        ''' </summary>
        ''' <remarks></remarks>
        Public Property LastAccessDatetime() As String
            Get
                Return _LastAccessDatetime
            End Get
            Set(ByVal value As String)
                _LastAccessDatetime = value
            End Set
        End Property
        Dim _LastAccessDatetime As String

        ''' <summary>
        ''' 登録区分(0か１)
        ''' </summary>
        ''' <remarks></remarks>
        Public Property RegistKbn() As String
            Get
                Return _RegistKbn
            End Get
            Set(ByVal value As String)
                _RegistKbn = value
            End Set
        End Property
        Dim _RegistKbn As String

        ''' <summary>
        ''' 完了日時
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CompleteDatetime() As String
            Get
                Return _CompleteDatetime
            End Get
            Set(ByVal value As String)
                _CompleteDatetime = value
            End Set
        End Property
        Dim _CompleteDatetime As String

        ''' <summary>
        ''' 患者氏名
        ''' </summary>
        ''' <remarks></remarks>
        Public Property PatientName() As String
            Get
                Return _PatientName
            End Get
            Set(ByVal value As String)
                _PatientName = value
            End Set
        End Property
        Dim _PatientName As String

        ''' <summary>
        ''' 患者カナ氏名
        ''' </summary>
        ''' <remarks></remarks>
        Public Property PatientKana() As String
            Get
                Return _PatientKana
            End Get
            Set(ByVal value As String)
                _PatientKana = value
            End Set
        End Property
        Dim _PatientKana As String
    End Class

End Class
End Namespace
