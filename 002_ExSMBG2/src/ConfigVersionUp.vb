Option Strict On
Option Explicit On

''' <summary>
''' Implements IDisposable only through the standard pattern; the class holds no resources, so
''' Dispose does nothing beyond setting a flag, and callers can wrap it in a Using block at no cost.
''' </summary>
Public Class ConfigVersionUp
    Implements IDisposable

#Region "IDisposable Support"
    ''' <summary>
    ''' Records that Dispose has already run; nothing else in the class reads it.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The disposing branch is empty because there are no managed objects to release, so the
        ' guard only decides whether the flag below is set for the first time.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' Sits outside the If, so a second Dispose call simply writes True again and has no other
        ' effect.
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passing True marks this as an explicit dispose rather than a finalizer run, and
        ' SuppressFinalize then tells the GC not to queue a finalizer for this instance.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Checks run in a fixed order; an upgrade step that needs a new section must come after the
    ''' step creating that section, as with exeName, poct and RfidSetting below.
    ''' </summary>
    Public Sub VersionUp()

        '===========================================================================================
        'ファイル受信パス
        If Not (Common.XML.IsExistKey("meter", "ReciveFolderPath")) Then
            ' Only the key is created here, with no SetValueBySettingConfig call, unlike most
            ' later keys that get an explicit default right after being created.
            Common.XML.SetKeyBySettingConfig("meter", "ReciveFolderPath")
        End If

        'exeName
        If Not (Common.XML.IsExistSection("exeName")) Then
            ' The exeName section must exist before the keys below are added to it; the later
            ' exeName keys (SmtWather, BGHid, BGRfid, extraCSV, NFC) also depend on this step
            ' having run first.
            Common.XML.SetSectionBySettingConfig("exeName")
        End If
        If Not (Common.XML.IsExistKey("exeName", "commMng")) Then
            Common.XML.SetKeyBySettingConfig("exeName", "commMng")
            ' The default stored for commMng is the same text as the key name itself.
            Common.XML.SetValueBySettingConfig("exeName", "commMng", "commMng")
        End If
        If Not (Common.XML.IsExistKey("exeName", "Serial")) Then
            ' Serial, Hid and Ble are created without a value, just like ReciveFolderPath above.
            Common.XML.SetKeyBySettingConfig("exeName", "Serial")
        End If
        If Not (Common.XML.IsExistKey("exeName", "Hid")) Then
            Common.XML.SetKeyBySettingConfig("exeName", "Hid")
        End If
        If Not (Common.XML.IsExistKey("exeName", "Ble")) Then
            Common.XML.SetKeyBySettingConfig("exeName", "Ble")
        End If

        'SMBG2.0から方針転換
        'その他、各セクションごとの項目を移さない
        If Common.XML.IsExistSection("Function") Then Common.XML.RemoveSection("Function")
        ' Each removal is guarded, so a file that never had the section, or has already been
        ' upgraded, skips RemoveSection rather than calling it on a missing entry.
        If Common.XML.IsExistSection("Animation") Then Common.XML.RemoveSection("Animation")
        If Common.XML.IsExistSection("displayMode") Then Common.XML.RemoveSection("displayMode")
        If Common.XML.IsExistSection("logbook") Then Common.XML.RemoveSection("logbook")
        If Common.XML.IsExistSection("trendgraph") Then Common.XML.RemoveSection("trendgraph")
        If Common.XML.IsExistSection("dailytrend") Then Common.XML.RemoveSection("dailytrend")
        If Common.XML.IsExistSection("histgram") Then Common.XML.RemoveSection("histgram")
        If Common.XML.IsExistSection("weeklytrend") Then Common.XML.RemoveSection("weeklytrend")
        If Common.XML.IsExistSection("piechart") Then Common.XML.RemoveSection("piechart")
        If Common.XML.IsExistSection("contents") Then Common.XML.RemoveSection("contents")
        If Common.XML.IsExistSection("karte") Then Common.XML.RemoveSection("karte")
        If Common.XML.IsExistSection("exercise") Then Common.XML.RemoveSection("exercise")
        If Common.XML.IsExistSection("searchDisp") Then Common.XML.RemoveSection("searchDisp")
        ' Removes the four per-connection port keys from meter; the surrounding meter section
        ' itself is kept and still receives keys later in this method.
        If Common.XML.IsExistKey("meter", "GTCommTCPPortNum") Then Common.XML.RemoveKeyBySettingConfig("meter", "GTCommTCPPortNum")
        If Common.XML.IsExistKey("meter", "SerialTCPPortNum") Then Common.XML.RemoveKeyBySettingConfig("meter", "SerialTCPPortNum")
        If Common.XML.IsExistKey("meter", "HidTCPPortNum") Then Common.XML.RemoveKeyBySettingConfig("meter", "HidTCPPortNum")
        If Common.XML.IsExistKey("meter", "BleTCPPortNum") Then Common.XML.RemoveKeyBySettingConfig("meter", "BleTCPPortNum")

        '------------------------------------------------------------------
        '1.0.0.11
        'exeName突合処理からの削除  
        If Common.XML.IsExistKey("exeName", "Smbg") Then
            ' Runs after the exeName section has been ensured, so the only case that needs
            ' handling is whether the Smbg key is present.
            Common.XML.RemoveKeyBySettingConfig("exeName", "Smbg")
        End If

        'アプリケーションセクション
        If Not (Common.XML.IsExistSection("application")) Then
            ' From here on, most blocks add a key and then immediately give it a default value, so
            ' a freshly created key never stays empty unless the default itself is an empty
            ' string.
            Common.XML.SetSectionBySettingConfig("application")
        End If

        If Not (Common.XML.IsExistKey("application", "edition")) Then
            Common.XML.SetKeyBySettingConfig("application", "edition")
            ' Defaults are stored as text, including numeric flags such as Splash "0" and
            ' PrintMode "0", because SetValueBySettingConfig is only ever given strings here.
            Common.XML.SetValueBySettingConfig("application", "edition", "Full")
        End If

        If Not (Common.XML.IsExistKey("application", "Splash")) Then
            Common.XML.SetKeyBySettingConfig("application", "Splash")
            Common.XML.SetValueBySettingConfig("application", "Splash", "0")
        End If

        'BGMセクション追加
        If Not (Common.XML.IsExistSection("bgm")) Then
            Common.XML.SetSectionBySettingConfig("bgm")
        End If

        If Not (Common.XML.IsExistKey("bgm", "FilePath")) Then
            Common.XML.SetKeyBySettingConfig("bgm", "FilePath")
            ' Path keys in bgm, meter, poct and LiteModeOption all start out blank, leaving the
            ' user to fill them in later.
            Common.XML.SetValueBySettingConfig("bgm", "FilePath", "")
        End If

        If Not (Common.XML.IsExistKey("bgm", "LogFolderPath")) Then
            Common.XML.SetKeyBySettingConfig("bgm", "LogFolderPath")
            Common.XML.SetValueBySettingConfig("bgm", "LogFolderPath", "")
        End If

        If Not (Common.XML.IsExistSection("bgmExeName")) Then
            Common.XML.SetSectionBySettingConfig("bgmExeName")
        End If

        If Not (Common.XML.IsExistKey("bgmExeName", "commMng")) Then
            Common.XML.SetKeyBySettingConfig("bgmExeName", "commMng")
            ' bgmExeName reuses the key names commMng and Serial from exeName but is a separate
            ' section, so these defaults ("BgmMng", "BgmComm") do not change the exeName values.
            Common.XML.SetValueBySettingConfig("bgmExeName", "commMng", "BgmMng")
        End If
        If Not (Common.XML.IsExistKey("bgmExeName", "Serial")) Then
            Common.XML.SetKeyBySettingConfig("bgmExeName", "Serial")
            Common.XML.SetValueBySettingConfig("bgmExeName", "Serial", "BgmComm")
        End If

        ' Lives in exeName, which the earlier block ensured, even though it sits between the bgm
        ' and meter steps.
        If Not (Common.XML.IsExistKey("exeName", "SmtWather")) Then
            Common.XML.SetKeyBySettingConfig("exeName", "SmtWather")
            Common.XML.SetValueBySettingConfig("exeName", "SmtWather", "SmtDataWatcher")
        End If

        If Not (Common.XML.IsExistKey("meter", "RelayFilePath")) Then
            Common.XML.SetKeyBySettingConfig("meter", "RelayFilePath")
            Common.XML.SetValueBySettingConfig("meter", "RelayFilePath", "")
        End If

        'printセクション追加
        If Not (Common.XML.IsExistSection("print")) Then
            Common.XML.SetSectionBySettingConfig("print")
        End If

        If Not (Common.XML.IsExistKey("print", "PrintMode")) Then
            Common.XML.SetKeyBySettingConfig("print", "PrintMode")
            Common.XML.SetValueBySettingConfig("print", "PrintMode", "0")
        End If

        'BGポクトセクション追加
        If Not (Common.XML.IsExistSection("poct")) Then
            ' The poct section is created before the BGHid and RFID path keys below are written
            ' into it, and the exeName keys in between rely on the exeName section created
            ' earlier.
            Common.XML.SetSectionBySettingConfig("poct")
        End If

        ' BGHid and BGRfid are ordinary exeName keys that happen to be added as part of the poct
        ' step; they are guarded the same way as the other exeName keys.
        If Not (Common.XML.IsExistKey("exeName", "BGHid")) Then
            Common.XML.SetKeyBySettingConfig("exeName", "BGHid")
            Common.XML.SetValueBySettingConfig("exeName", "BGHid", "CalriTix")
        End If

        If Not (Common.XML.IsExistKey("exeName", "BGRfid")) Then
            Common.XML.SetKeyBySettingConfig("exeName", "BGRfid")
            Common.XML.SetValueBySettingConfig("exeName", "BGRfid", "PGRfid")
        End If

        If Not (Common.XML.IsExistKey("poct", "BGHidPath")) Then
            Common.XML.SetKeyBySettingConfig("poct", "BGHidPath")
            Common.XML.SetValueBySettingConfig("poct", "BGHidPath", "")
        End If

        If Not (Common.XML.IsExistKey("poct", "BGHidLogPath")) Then
            Common.XML.SetKeyBySettingConfig("poct", "BGHidLogPath")
            Common.XML.SetValueBySettingConfig("poct", "BGHidLogPath", "")
        End If

        If Not (Common.XML.IsExistKey("poct", "BGHidQCPath")) Then
            Common.XML.SetKeyBySettingConfig("poct", "BGHidQCPath")
            Common.XML.SetValueBySettingConfig("poct", "BGHidQCPath", "")
        End If

        If Not (Common.XML.IsExistKey("poct", "BGHidQcLogPath")) Then
            Common.XML.SetKeyBySettingConfig("poct", "BGHidQcLogPath")
            Common.XML.SetValueBySettingConfig("poct", "BGHidQcLogPath", "")
        End If


        If Not (Common.XML.IsExistKey("poct", "RFIDPath")) Then
            Common.XML.SetKeyBySettingConfig("poct", "RFIDPath")
            Common.XML.SetValueBySettingConfig("poct", "RFIDPath", "")
        End If

        If Not (Common.XML.IsExistKey("poct", "RFIDLogPath")) Then
            Common.XML.SetKeyBySettingConfig("poct", "RFIDLogPath")
            Common.XML.SetValueBySettingConfig("poct", "RFIDLogPath", "")
        End If

        If Not (Common.XML.IsExistKey("poct", "RFIDQcPath")) Then
            Common.XML.SetKeyBySettingConfig("poct", "RFIDQcPath")
            Common.XML.SetValueBySettingConfig("poct", "RFIDQcPath", "")
        End If

        If Not (Common.XML.IsExistKey("poct", "RFIDQcLogPath")) Then
            Common.XML.SetKeyBySettingConfig("poct", "RFIDQcLogPath")
            Common.XML.SetValueBySettingConfig("poct", "RFIDQcLogPath", "")
        End If

        If Not (Common.XML.IsExistSection("RfidSetting")) Then
            Common.XML.SetSectionBySettingConfig("RfidSetting")
        End If

        ' All three RfidSetting buzzer flags default to "1"; a key that is already present keeps
        ' whatever value it has.
        If Not (Common.XML.IsExistKey("RfidSetting", "BuzzarOnConnected")) Then
            Common.XML.SetKeyBySettingConfig("RfidSetting", "BuzzarOnConnected")
            Common.XML.SetValueBySettingConfig("RfidSetting", "BuzzarOnConnected", "1")
        End If
        If Not (Common.XML.IsExistKey("RfidSetting", "BuzzarOnConnected")) Then
            Common.XML.SetKeyBySettingConfig("RfidSetting", "BuzzarOnConnected")
            Common.XML.SetValueBySettingConfig("RfidSetting", "BuzzarOnConnected", "1")
        End If

        If Not (Common.XML.IsExistKey("RfidSetting", "BuzzarOnErrDisconnected")) Then
            Common.XML.SetKeyBySettingConfig("RfidSetting", "BuzzarOnErrDisconnected")
            Common.XML.SetValueBySettingConfig("RfidSetting", "BuzzarOnErrDisconnected", "1")
        End If

        If Not (Common.XML.IsExistKey("RfidSetting", "BuzzarOnDisconnected")) Then
            Common.XML.SetKeyBySettingConfig("RfidSetting", "BuzzarOnDisconnected")
            Common.XML.SetValueBySettingConfig("RfidSetting", "BuzzarOnDisconnected", "1")
        End If

        ' Nothing in this method creates the dataSources section, so this key and commandTimeout
        ' further down rely on that section already being in the file.
        If Not (Common.XML.IsExistKey("dataSources", "connectTimeout")) Then
            Common.XML.SetKeyBySettingConfig("dataSources", "connectTimeout")
            Common.XML.SetValueBySettingConfig("dataSources", "connectTimeout", "3")
        End If

        ' Unlike the other steps, this check looks at the value rather than at whether the key
        ' exists, and it runs on every call. For example, Ble = "X" is rewritten to "" each time
        ' VersionUp runs, while a Ble that already equals "" is left alone.
        If Common.XML.GetValueBySettingConfig("exeName", "Ble") <> "" Then
            Common.XML.SetValueBySettingConfig("exeName", "Ble", "")
        End If

        If Not (Common.XML.IsExistKey("exeName", "extraCSV")) Then
            Common.XML.SetKeyBySettingConfig("exeName", "extraCSV")
            Common.XML.SetValueBySettingConfig("exeName", "extraCSV", "")
        End If

        ' The section is created before OutputUse ("0") and OutputPath (blank) are added to it.
        If Not (Common.XML.IsExistSection("LiteModeOption")) Then
            Common.XML.SetSectionBySettingConfig("LiteModeOption")
        End If

        If Not (Common.XML.IsExistKey("LiteModeOption", "OutputUse")) Then
            Common.XML.SetKeyBySettingConfig("LiteModeOption", "OutputUse")
            Common.XML.SetValueBySettingConfig("LiteModeOption", "OutputUse", "0")
        End If
        If Not (Common.XML.IsExistKey("LiteModeOption", "OutputPath")) Then
            Common.XML.SetKeyBySettingConfig("LiteModeOption", "OutputPath")
            Common.XML.SetValueBySettingConfig("LiteModeOption", "OutputPath", "")
        End If

        ' Joins connectTimeout ("3") in dataSources; the two timeouts are separate keys with their
        ' own defaults.
        If Not (Common.XML.IsExistKey("dataSources", "commandTimeout")) Then
            Common.XML.SetKeyBySettingConfig("dataSources", "commandTimeout")
            Common.XML.SetValueBySettingConfig("dataSources", "commandTimeout", "5")
        End If

        'CSVセクション追加
        If Not (Common.XML.IsExistSection("CSV")) Then
            Common.XML.SetSectionBySettingConfig("CSV")
        End If

        ' Both CSV encoding keys are set only if missing, so an encoding chosen earlier for either
        ' the Smbg or the Poct side is kept.
        If Not (Common.XML.IsExistKey("CSV", "SmbgEncoding")) Then
            Common.XML.SetKeyBySettingConfig("CSV", "SmbgEncoding")
            Common.XML.SetValueBySettingConfig("CSV", "SmbgEncoding", "SJIS")
        End If

        If Not (Common.XML.IsExistKey("CSV", "PoctEncoding")) Then
            Common.XML.SetKeyBySettingConfig("CSV", "PoctEncoding")
            Common.XML.SetValueBySettingConfig("CSV", "PoctEncoding", "UTF8")
        End If

        If Not (Common.XML.IsExistKey("application", "Topmost")) Then
            Common.XML.SetKeyBySettingConfig("application", "Topmost")
            Common.XML.SetValueBySettingConfig("application", "Topmost", "0")
        End If

        If Not (Common.XML.IsExistKey("exeName", "NFC")) Then
            Common.XML.SetKeyBySettingConfig("exeName", "NFC")
            Common.XML.SetValueBySettingConfig("exeName", "NFC", "GTNFC")
        End If

        If Not (Common.XML.IsExistKey("meter", "NfcFilePath")) Then
            Common.XML.SetKeyBySettingConfig("meter", "NfcFilePath")
            Common.XML.SetValueBySettingConfig("meter", "NfcFilePath", "")
        End If

        If Not (Common.XML.IsExistKey("application", "EnvironmentLog")) Then
            Common.XML.SetKeyBySettingConfig("application", "EnvironmentLog")
            Common.XML.SetValueBySettingConfig("application", "EnvironmentLog", "")
        End If

        ' The last step in the pass; LogRotate gets the default text "6" only when the key does
        ' not already exist.
        If Not (Common.XML.IsExistKey("application", "LogRotate")) Then
            Common.XML.SetKeyBySettingConfig("application", "LogRotate")
            Common.XML.SetValueBySettingConfig("application", "LogRotate", "6")
        End If

    End Sub
End Class
