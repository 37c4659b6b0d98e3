Namespace Norvozo
    ''' <summary>
    ''' Norvozo連携モードのエラーログ
    ''' </summary>
    Public Class ComLog

        ''' <summary>
        ''' エラーログ書込（Norvozo連携モードの時のみ。SVモードは SV.ComLog.ErrorLogSV）
        ''' </summary>
        Public Shared Sub ErrorLogNorvozo(ByVal Ex As Exception, _
                                          ByVal MethodBase As System.Reflection.MethodBase)
            ' Logs through SV.ComLog.ErrorLog in every mode except SVMODE; in SVMODE nothing is
            ' written here and the exception is not rethrown.
            If getIniPGMode() <> ComDef.PG_MODE.SVMODE Then
                SV.ComLog.ErrorLog(Ex, MethodBase)
            End If
        End Sub

    End Class
End Namespace
