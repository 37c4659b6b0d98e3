''' <summary>
''' configファイルのバージョンアップを行う
''' </summary>
Public Class ConfigVersionUp
    Implements IDisposable

#Region " IDisposable Support "
    ''' <summary>
    ''' Set by the first Dispose call; a later call changes nothing else.
    ''' </summary>
    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' バージョンアップを行う
    ''' </summary>
    Public Sub VersionUp()

        '接続履歴保存機能　モードキー追加
        If Not PgRfidexeXML.IsExistKey("RfidSetting", "ConnLogMode") Then
            ' The key is created first and its value is set in a separate call. The existence
            ' check means a key that is already present keeps its stored value, so running
            ' VersionUp again leaves earlier settings alone.
            PgRfidexeXML.SetKeyBySettingConfig("RfidSetting", "ConnLogMode")
            '値の設定
            PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "ConnLogMode", "1")
        End If

        '測定年月日時刻温度変更機能　モードキー追加
        If Not PgRfidexeXML.IsExistKey("RfidSetting", "TimeSetMode") Then
            ' New installations get TimeSetMode "0".
            PgRfidexeXML.SetKeyBySettingConfig("RfidSetting", "TimeSetMode")
            '値の設定
            PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "TimeSetMode", "0")
        End If

        '測定年月日時刻温度変更機能　使用制限回数キー追加
        If Not PgRfidexeXML.IsExistKey("RfidSetting", "TimeSetLimit") Then
            ' TimeSetLimit starts at "10"; like the other values, it is stored as a string.
            PgRfidexeXML.SetKeyBySettingConfig("RfidSetting", "TimeSetLimit")
            '値の設定
            PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "TimeSetLimit", "10")
        End If


    End Sub


End Class
