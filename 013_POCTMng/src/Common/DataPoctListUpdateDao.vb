' Loads every row of the POCT_LIST_UPDATE table into an in-memory list of Record objects and hands
' them to callers. The constructor sets the inherited _TableName, Load builds its query from it
' and replaces _List through ConvertDataTable, and GetRecordcount and GetRecord then read that
' list. Nothing here writes to the database, and setRecord only keeps a record in memory. Load has
' to run before GetRecord, because _List starts out empty.
Namespace Common
Public Class DataPoctListUpdateDao
    Inherits POCTMng.Common.BaseDao


    ''' <summary>
    ''' Public constants that callers can reach as DataPoctListUpdateDao.DEF_POCT_UPDATE_TIME and so
    ''' on without an instance; each is a six-digit string, and the four values rise in order.
    ''' </summary>
    Public Const DEF_POCT_UPDATE_TIME As String = "050000"
    Public Const DEF_POCT_UPDATE_TIME2 As String = "110000"
    Public Const DEF_POCT_UPDATE_TIME3 As String = "170000"
    Public Const DEF_POCT_UPDATE_TIME4 As String = "210000"

    Sub New()
        ' Load builds "SELECT * FROM " plus this inherited field, so it has to be set before Load
        ' is called, and changing it points every query of this class at another table.
        _TableName = "POCT_LIST_UPDATE"
    End Sub

    ''' <summary>
    ''' Holds the rows read by the last Load, in the order the DataTable returned them; it starts as
    ''' an empty list, so GetRecordcount returns 0 before any Load.
    ''' </summary>
    Private _List As New List(Of Record)()

    ''' <summary>
    ''' Holds whatever setRecord last received; it starts as a blank Record whose properties are all
    ''' Nothing.
    ''' </summary>
    Private _Record As New Record()

    'レコード数取得
    Public Function GetRecordcount() As Integer
        ' Counts _List, so the value reflects the last Load rather than the current state of the
        ' table.
        Return _List.Count
    End Function

    Public Function GetRecord() As Record
        ' Returns the first loaded row only; with an empty _List the List(Of T) indexer throws
        ' ArgumentOutOfRangeException, so callers should check GetRecordcount first.
        Return _List(0)
    End Function


    ''' <summary>
    ''' Reads the whole table. When the table has no rows, _List is cleared, so GetRecordcount
    ''' reports zero.
    ''' </summary>
    Public Sub Load()

        Dim strSQL As String = ""
        strSQL = "SELECT * FROM " & _TableName

        ' The query has no WHERE or ORDER BY, so every row is read and the row order is whatever
        ' the database returns.
        Dim dt As DataTable = My.Application.DB.GetDataTable(strSQL)

        ' Either branch replaces _List as a whole, so a second Load discards the records of the
        ' first instead of adding to them.
        If dt.Rows.Count > 0 Then
            _List = ConvertDataTable(dt)
        Else
            _List = New List(Of Record)
        End If

    End Sub

    'データベースの値リストへの設定
    Private Function ConvertDataTable(prmDt As DataTable) As List(Of Record)
        Dim List As New List(Of Record)()
        ' Builds one Record per DataRow with index i matching the row position, so element 0 of
        ' the result is the first row of the DataTable.
        For i As Integer = 0 To prmDt.Rows.Count - 1
            With prmDt
                Dim wRec As New Record()
                ' Each column is looked up by name, and a missing column makes the DataRow indexer
                ' throw ArgumentException, so renaming a column means changing the matching string
                ' here; every value passes through Text.NullConvertNothing before it is stored in
                ' a string property.
                wRec.UpdateTime = Text.NullConvertNothing(.Rows(i)("UPDATE_TIME"))
                wRec.UpdateTermId = Text.NullConvertNothing(.Rows(i)("UPDATE_TERM_ID"))
                wRec.UpdateTimestamp = Text.NullConvertNothing(.Rows(i)("UPDATE_TIMESTAMP"))
                wRec.UpdateTermIdUser = Text.NullConvertNothing(.Rows(i)("UPDATE_TERM_ID_USER"))
                wRec.UpdateTimestampUser = Text.NullConvertNothing(.Rows(i)("UPDATE_TIMESTAMP_USER"))
                wRec.UpdateTime2 = Text.NullConvertNothing(.Rows(i)("UPDATE_TIME2"))
                wRec.UpdateTime3 = Text.NullConvertNothing(.Rows(i)("UPDATE_TIME3"))
                wRec.UpdateTime4 = Text.NullConvertNothing(.Rows(i)("UPDATE_TIME4"))
                wRec.UpdateTime5 = Text.NullConvertNothing(.Rows(i)("UPDATE_TIME5"))
                wRec.UpdateTime6 = Text.NullConvertNothing(.Rows(i)("UPDATE_TIME6"))
                wRec.UpdateTime7 = Text.NullConvertNothing(.Rows(i)("UPDATE_TIME7"))
                wRec.UpdateTime8 = Text.NullConvertNothing(.Rows(i)("UPDATE_TIME8"))
                List.Add(wRec)
            End With
        Next
        Return List
    End Function

    Public Sub setRecord(prmRecord As Record)
        ' Stores the reference, not a copy, so later changes to prmRecord's properties show
        ' through _Record; _List and the database are not touched.
        _Record = prmRecord
    End Sub


    ''' <summary>
    ''' Plain holder of twelve string properties, one per column mapped in ConvertDataTable; each
    ''' property just reads or writes its backing field, with no validation.
    ''' </summary>
    Public Class Record
        Private _UpdateTime As String
        Private _UpdateTermId As String
        Private _UpdateTimestamp As String
        Private _UpdateTermIdUser As String
        Private _UpdateTimestampUser As String
        Private _UpdateTime2 As String
        Private _UpdateTime3 As String
        Private _UpdateTime4 As String
        Private _UpdateTime5 As String
        Private _UpdateTime6 As String
        Private _UpdateTime7 As String
        Private _UpdateTime8 As String
        Public Property UpdateTime() As String
            Get
                Return _UpdateTime
            End Get
            Set(value As String)
                _UpdateTime = value
            End Set
        End Property
        Public Property UpdateTermId() As String
            Get
                Return _UpdateTermId
            End Get
            Set(value As String)
                _UpdateTermId = value
            End Set
        End Property
        Public Property UpdateTimestamp() As String
            Get
                Return _UpdateTimestamp
            End Get
            Set(value As String)
                _UpdateTimestamp = value
            End Set
        End Property
        Public Property UpdateTermIdUser() As String
            Get
                Return _UpdateTermIdUser
            End Get
            Set(value As String)
                _UpdateTermIdUser = value
            End Set
        End Property
        Public Property UpdateTimestampUser() As String
            Get
                Return _UpdateTimestampUser
            End Get
            Set(value As String)
                _UpdateTimestampUser = value
            End Set
        End Property
        Public Property UpdateTime2() As String
            Get
                Return _UpdateTime2
            End Get
            Set(value As String)
                _UpdateTime2 = value
            End Set
        End Property
        Public Property UpdateTime3() As String
            Get
                Return _UpdateTime3
            End Get
            Set(value As String)
                _UpdateTime3 = value
            End Set
        End Property
        Public Property UpdateTime4() As String
            Get
                Return _UpdateTime4
            End Get
            Set(value As String)
                _UpdateTime4 = value
            End Set
        End Property
        Public Property UpdateTime5() As String
            Get
                Return _UpdateTime5
            End Get
            Set(value As String)
                _UpdateTime5 = value
            End Set
        End Property
        Public Property UpdateTime6() As String
            Get
                Return _UpdateTime6
            End Get
            Set(value As String)
                _UpdateTime6 = value
            End Set
        End Property
        Public Property UpdateTime7() As String
            Get
                Return _UpdateTime7
            End Get
            Set(value As String)
                _UpdateTime7 = value
            End Set
        End Property
        Public Property UpdateTime8() As String
            Get
                Return _UpdateTime8
            End Get
            Set(value As String)
                _UpdateTime8 = value
            End Set
        End Property


    End Class

End Class
End Namespace
