Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_COMM_SETTING(端末ごとの通信方式の使用設定)へのアクセス処理クラス
    ''' </summary>
    Public Class DataInfCommSettingDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "INF_COMM_SETTING"
        End Sub

        ''' <summary>
        ''' SMBG NFCの初期値("0":使用しない)を未設定の行に登録
        ''' </summary>
        Public Sub RegSMBGNfcInit()
            ' Only rows where SMBG_NFC is NULL or an empty string get "0". Rows that already hold
            ' a value keep it, so calling this again changes nothing further.
            DB.ExecuteSQL("UPDATE INF_COMM_SETTING SET SMBG_NFC = ? WHERE SMBG_NFC IS NULL OR SMBG_NFC = ''", New Object() {"0"})
        End Sub
    End Class
End Namespace
