Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' DBVersionUpLog(バージョンアップの履歴。SEQは自動採番)へのアクセス処理クラス
    ''' </summary>
    Public Class DBVersionUpLogDao
        Inherits BaseDao

        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "DBVersionUpLog"
        End Sub

        ''' <summary>
        ''' 登録(日時は現在、端末はこのPC)
        ''' </summary>
        Public Sub Regist(ByVal prmDBVersion As String, ByVal prmMessage As String)
            ' The time comes from the local clock and the terminal from the machine name. SEQ is
            ' left out of the column list, so the database numbers it.
            DB.ExecuteSQL("INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID) VALUES (?, ?, ?, ?)",
                          New Object() {DateTime.Now, prmDBVersion, prmMessage, System.Environment.MachineName})
        End Sub
    End Class
End Namespace
