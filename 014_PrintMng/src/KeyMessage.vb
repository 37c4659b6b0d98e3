Imports System.Windows
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.Xml
Imports LogLib

Public Class KeyMessage
    Private Const CLASS_NAME As String = "KeyMessage"
    ''' <summary>
    ''' Caption used for every dialog ShowAc shows.
    ''' </summary>
    Private title As String = "BRIDETEC SMBG Viewer"
    ''' <summary>
    ''' Placeholder template; the positional ShowAc overload swaps its 0 for each argument index to
    ''' build keys.
    ''' </summary>
    Public Const RepChar As String = "{0}"

#Region "  "
    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="prmW">メッセージ表示する親ウィンドウ</param>
    ''' <param name="key">検索キー</param>
    ''' <param name="prm">文字置換する内容
    ''' 　                  [0]ＩＤ:オーダー番号 指定の行を編集中です。
    ''' 　                  [1]データを取得できません。
    ''' </param>
    ''' <returns>MessageBoxで指定されたdialogresult</returns>
    ''' <remarks>呼び元
    ''' 　Shared func @ 共通 \Common\Com.vb を参考にすること </remarks>
    Public Function ShowAc(ByVal prmW As Window, ByVal key As String, ByVal ParamArray rep() As String) As Forms.DialogResult
        Try
            ' Builds keys from argument positions: for rep = {"ID1", "x"} the table holds
            ' "{0}"→"ID1" and "{1}"→"x", and index 10 gives "{10}". Indexes are distinct, so Add
            ' never meets a duplicate key.
            Dim ht As New Hashtable()
            For i As Integer = 0 To rep.Length - 1
                ht.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next
            Return ShowAc(prmW, key, ht)
        Catch ex As Exception
            ' Failures are logged and then passed on to the caller.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Bl, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try
    End Function
    Public Function ShowAc(ByVal prmWindow As Window, ByVal key As String, ByVal prm As Hashtable) As Forms.DialogResult
        Try
            ' GetMessage always returns an Item. On failure it carries MsgKey "ERROR" with the
            ' exception text as Message, so that text is what the dialog shows. An unknown key
            ' yields an empty message with the Item defaults.
            Using msg As Item = Me.GetMessage(key)
                If Not IsNothing(prm) Then
                    For Each entry As DictionaryEntry In prm
                        ' Hashtable order is unspecified, so replacement text that itself contains
                        ' a placeholder may or may not be replaced again.
                        msg.Message = msg.Message.Replace(entry.Key, entry.Value)
                    Next
                End If
                ' Converts the two-character sequence backslash-n stored in the XML into real line
                ' breaks.
                msg.Message = msg.Message.Replace("\n", Environment.NewLine)
                ' 文字置換されていない場合記号が表示されてしまうため削除
                msg.Message = Regex.Replace(msg.Message, "{[0-9]+}", "")
                Return System.Windows.MessageBox.Show(prmWindow, msg.Message, title, msg.Button, msg.Icon, msg.DefaultBtn)
            End Using
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Bl, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' 見つからない場合、<Key>ERROR</Key>が返却されるため、
    ''' 業務処理の中では使用しないこと！！
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns>Item</returns>
    Public Function GetMessage(ByVal key As String, Optional ByVal prm As Hashtable = Nothing) As Item
        Dim msg As Item = New Item()
        Try

            Dim ds As New System.Data.DataSet()
            ' The file is parsed afresh on each call, so edits to Message.xml apply to the next
            ' message shown.
            ds.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory() & "Message.xml", System.Data.XmlReadMode.Auto)
            Dim dt As System.Data.DataTable = ds.Tables("Message")
            ' Scans rows in file order and stops at the first whose MsgKey equals key exactly
            ' (case-sensitive). Columns MsgKey, Text, Icon, Button and DefaultButton must exist; a
            ' missing table or column raises an exception handled below.
            For i As Integer = 0 To dt.Rows.Count - 1
                If key = dt.Rows(i).Item("MsgKey").ToString Then
                    msg.MsgKey = dt.Rows(i).Item("MsgKey").ToString
                    msg.Message = dt.Rows(i).Item("Text").ToString
                    msg.Icon = GetIcon(dt.Rows(i).Item("Icon").ToString)
                    msg.Button = GetButton(dt.Rows(i).Item("Button").ToString)
                    msg.DefaultBtn = GetDefaultButton(dt.Rows(i).Item("DefaultButton").ToString)
                    ' This optional replacement gives callers filled text without a dialog; ShowAc
                    ' does its own replacement and does not pass prm.
                    If Not IsNothing(prm) Then
                        Dim entry As DictionaryEntry
                        For Each entry In prm
                            msg.Message = msg.Message.Replace(entry.Key, entry.Value)
                        Next
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Bl, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' The exception is not rethrown here; the caller gets an Item flagged "ERROR" carrying
            ' the exception text.
            msg.MsgKey = "ERROR"
            msg.Message = ex.Message
        End Try
        Return msg
    End Function

    ''' <summary>
    ''' Holds one resolved message and its dialog settings. Dispose does nothing, so the Using in
    ''' ShowAc only limits the variable's scope.
    ''' </summary>
    Public Class Item
        Implements IDisposable
        Public MsgKey As String = ""
        Public Message As String = ""
        Public Icon As MessageBoxIcon = Nothing
        Public Button As MessageBoxButtons = MessageBoxButtons.OK
        Public DefaultBtn As MessageBoxDefaultButton = MessageBoxResult.Yes
        Public Sub Dispose() Implements System.IDisposable.Dispose
        End Sub
    End Class


    Private Shared Function GetIcon(ByVal icon As String) As MessageBoxIcon
        Dim retIcon As MessageBoxIcon = MessageBoxIcon.Information
        Try
            ' A numeric string is cast straight to the enum. Otherwise names are matched
            ' case-insensitively by comparing upper-cased text, so "warning" gives Warning, and an
            ' unknown name falls back to Information.
            If Common.Text.Com_IsNumeric(icon) Then
                Return CType(icon, MessageBoxIcon)
            End If
            Select Case icon.ToUpper
                Case "Error".ToUpper
                    retIcon = MessageBoxIcon.Error
                Case "Exclamation".ToUpper
                    retIcon = MessageBoxIcon.Exclamation
                Case "Information".ToUpper
                    retIcon = MessageBoxIcon.Information
                Case "Question".ToUpper
                    retIcon = MessageBoxIcon.Question
                Case "Warning".ToUpper
                    retIcon = MessageBoxIcon.Warning
            End Select
            Return retIcon
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Bl, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try
    End Function

    Private Shared Function GetButton(ByVal button As String) As MessageBoxButtons
        Dim retButton As MessageBoxButtons = MessageBoxButtons.OK
        Try
            ' Same numeric-or-name rule as GetIcon; only OK and YesNo are recognised by name, and
            ' any other name gives OK.
            If Common.Text.Com_IsNumeric(button) Then
                Return CType(button, MessageBoxButtons)
            End If
            Select Case button.ToUpper
                Case "OK".ToUpper
                    retButton = MessageBoxButtons.OK
                Case "YesNo".ToUpper
                    retButton = MessageBoxButtons.YesNo
            End Select
            Return retButton
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Bl, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try
    End Function

    Private Shared Function GetDefaultButton(ByVal defaultButton As String) As MessageBoxResult
        Dim retButton As MessageBoxResult = MessageBoxResult.OK
        Try
            ' Button1 maps to Yes and Button2 to No. A numeric string is cast directly, and any
            ' other text gives OK.
            If Common.Text.Com_IsNumeric(defaultButton) Then
                Return CType(defaultButton, MessageBoxResult)
            End If
            Select Case defaultButton.ToUpper
                Case "Button1".ToUpper
                    retButton = MessageBoxResult.Yes
                Case "Button2".ToUpper
                    retButton = MessageBoxResult.No
            End Select
            Return retButton
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Bl, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try
    End Function
#End Region

End Class
