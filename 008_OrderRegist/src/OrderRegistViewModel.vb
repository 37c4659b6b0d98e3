''' <summary>
''' ＶＭ(依頼簡易登録)
''' </summary>
''' <remarks>
''' The view binds to OrderRegistModel's properties directly; this class only adds the names the view
''' calls. RegistModeIns takes the mode Display was given (Structures.TransDiv).
''' </remarks>
Public Class OrderRegistViewModel
    Inherits OrderRegistModel

    ''' <summary>
    ''' 登録モード（Structures.TransDiv と同じ値）
    ''' </summary>
    Public Enum EditDiv
        InsertNew = 0
        RegistNext = Structures.TransDiv.Update
        RegistPatient = Structures.TransDiv.Add_Existing
    End Enum

    ''' <summary>
    ''' 登録ボタン押下：データ保存
    ''' </summary>
    ''' <returns>True:Save成功 / False:Save失敗</returns>
    Public Function IsDataSave() As Boolean
        Return DataSave()
    End Function

End Class
