Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' M_METER(機器の種類のマスタ：機器コードと名前)へのアクセス処理クラス
    ''' </summary>
    Public Class DataMeterDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "M_METER"
        End Sub

        ''' <summary>
        ''' 機器コードで削除
        ''' </summary>
        Public Sub Delteby(ByVal prmMeterCode As String)
            ' Deletes every row with this METER_CODE. If none match, nothing changes and no error
            ' is raised.
            DB.ExecuteSQL("DELETE FROM M_METER WHERE METER_CODE = ?", New Object() {prmMeterCode})
        End Sub
    End Class
End Namespace
