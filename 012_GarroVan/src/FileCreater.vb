''' <summary>
''' Supplies the base class's file writer with its output folder, which is read from the poct
''' RFIDPath setting and created when it does not exist.
''' </summary>
Public Class FileCreater
    Inherits FileCreaterBase

    ''' <summary>
    ''' 保存パス
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetFilePutDirectory() As String
        Dim Path As String = Common.XML.GetValueBySettingConfig("poct", "RFIDPath")

        'フォルダが無かったら新規作成
        If (IO.Directory.Exists(Path) = False) Then
            IO.Directory.CreateDirectory(Path)
        End If

        Return Path
    End Function

End Class
