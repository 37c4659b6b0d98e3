Namespace Norvozo
    ''' <summary>
    ''' Norvozo連携モードのDBアクセス（PGRFIDDIFFMAS：測定器毎の最終取込測定番号）
    ''' 接続先は SMBG.config の dataSources
    ''' </summary>
    Public Class DBCommon
        Inherits Common.DBCommon
    End Class
End Namespace
