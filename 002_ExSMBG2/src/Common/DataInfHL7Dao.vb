Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_HL7(HL7出力のメッセージヘッダー：送信・受信アプリケーションと施設、版)へのアクセス処理クラス
    ''' </summary>
    Public Class DataInfHL7Dao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' Starts empty, so GetRecordcount returns 0 until Load runs.
        ''' </summary>
        Private _dt As New DataTable

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "INF_HL7"
        End Sub

        Public Sub Load()
            ' Caches every INF_HL7 row, so GetRecordcount can show whether a header row already
            ' exists.
            _dt = DB.GetDataTable("SELECT * FROM INF_HL7", False)
        End Sub

        Public Function GetRecordcount() As Integer
            Return _dt.Rows.Count
        End Function

        ''' <summary>
        ''' 初期登録(送信アプリケーション SMBG、HL7 2.5)
        ''' </summary>
        Public Sub initInsert()
            ' The five values go in by position: sending application "SMBG", VERSION_ID "2.5", and
            ' empty facility and receiving fields. Each call adds a row without checking, so check
            ' GetRecordcount first.
            DB.ExecuteSQL("INSERT INTO INF_HL7 (SENDING_APPLICATION, SENDING_FACILITY, RECEIVING_APPLICATION, RECEIVING_FACILITY, VERSION_ID) VALUES (?, ?, ?, ?, ?)",
                          New Object() {"SMBG", "", "", "", "2.5"})
        End Sub
    End Class
End Namespace
