' Shows dialog messages looked up by key in AlertMessage.xml in the application base directory.
' The ParamArray Show turns its strings into a {0}, {1}, … Hashtable and hands it to the Hashtable
' Show. That overload calls GetMessage, fills in the placeholders, turns literal "\n" into line
' breaks, strips any placeholders left over and opens a WPF MessageBox. GetMessage rereads the XML
' on every call and takes the first row whose MsgKey matches. GetIcon, GetButton and
' GetDefaultButton turn that row's text into enum values, accepting either numbers or names.
Imports System.Xml
Imports System.Windows.Forms
Imports System.Windows
Imports System.Text.RegularExpressions


Public Class KeyMessage

    ''' <summary>
    ''' Every dialog opened by Show uses this caption.
    ''' </summary>
    Private title As String = "MEQNET SMBG Viewer"
    ''' <summary>
    ''' Placeholder keys are built by replacing the "0" with an index; for example index 12 gives
    ''' "{12}".
    ''' </summary>
    Public Const RepChar As String = "{0}"
    Dim _MessageFile As String = "AlertMessage.xml"

#Region "メッセージ表示(手抜き)"
    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="rep">テキスト(Messageテーブル "{0}")に対するパラメータ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Show(ByVal key As String, ByVal ParamArray rep() As String) As System.Windows.Forms.DialogResult
        Dim hash As New Hashtable
        ' With no rep values the loop does not run, and the Hashtable passed on is empty.
        For idx = 0 To rep.Length - 1
            hash.Add(RepChar.Replace("0", idx.ToString), rep(idx))
        Next
        ' The WPF result is cast to the Forms DialogResult by number. The two enums share the
        ' values for OK (1), Cancel (2), Yes (6) and No (7).
        Return CType(Show(key, hash), System.Windows.Forms.DialogResult)
    End Function
#End Region

#Region "メッセージ表示"
    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="key">key</param>
    ''' <param name="prm">パラメータHashtable</param>
    ''' <returns>ダイアログの結果</returns>
    ''' <remarks>パラメータHashtable
    ''' Add("{0}","結果ファイル")
    ''' Add("{1}","結果ファイル削除")
    ''' </remarks>
    Public Overloads Function Show(ByVal key As String, ByVal prm As Hashtable) As System.Windows.MessageBoxResult
        ' Using calls Item.Dispose when the dialog closes, and that Dispose does nothing.
        Using msgitem As KeyMessage.Item = GetMessage(key)
            '測定結果ファイル書き込みエラー
            '{0}
            'のため新しい結果ファイルは作成されませんでした。
            If Not IsNothing(prm) Then
                For Each ent As DictionaryEntry In prm
                    msgitem.Message = msgitem.Message.Replace(ent.Key, ent.Value)
                Next
            End If
            ' Message text written with a literal backslash-n becomes a real line break.
            msgitem.Message = msgitem.Message.Replace("\n", Environment.NewLine)
            ' Any placeholder still unfilled is removed; for example "{0} of {1}" with only
            ' {0}="A" shows "A of ".
            msgitem.Message = Regex.Replace(msgitem.Message, "{[0-9]+}", "")
            ' The Forms-typed fields are cast to the WPF enums by number. Button and icon values
            ' match between the two libraries. DefaultBtn already holds a MessageBoxResult number,
            ' so Yes stays 6 and No stays 7.
            Return System.Windows.MessageBox.Show(msgitem.Message, title, CType(msgitem.Button, MessageBoxButton), CType(msgitem.Icon, MessageBoxImage), CType(msgitem.DefaultBtn, MessageBoxResult), System.Windows.MessageBoxOptions.ServiceNotification)
        End Using
    End Function
#End Region

#Region "Keyからメッセージ取得"

    ''' <summary>
    ''' One message row. It implements IDisposable only so that Show can hold it in a Using block.
    ''' </summary>
    Public Class Item
        Implements IDisposable

        Public MsgKey As String = ""
        Public Message As String = ""
        Public Icon As System.Windows.Forms.MessageBoxIcon = MessageBoxIcon.None
        Public Button As System.Windows.Forms.MessageBoxButtons = MessageBoxButtons.OK
        ''' <summary>
        ''' The default is MessageBoxResult.Yes stored as a number in a Forms-typed field; Show
        ''' later casts it back to MessageBoxResult.
        ''' </summary>
        Public DefaultBtn As System.Windows.Forms.MessageBoxDefaultButton = CType(System.Windows.MessageBoxResult.Yes, System.Windows.Forms.MessageBoxDefaultButton)

        Sub Dispose() Implements IDisposable.Dispose

        End Sub
    End Class

    ''' <summary>
    ''' Keyからメッセージ取得
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMessage(ByVal key As String, Optional prm As Hashtable = Nothing) As KeyMessage.Item
        ' If no row matches, these defaults come back unchanged: an empty message, no icon and an
        ' OK button.
        Dim Info As New Item
        Try
            Dim ds As New DataSet
            ' A missing file or malformed XML throws here, and the Catch below handles it.
            ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & _MessageFile, XmlReadMode.Auto)

            ' If the XML has no Message table, dt is Nothing and dt.Rows throws, so the Catch
            ' below handles that case too.
            Dim dt As DataTable = ds.Tables("Message")
            For idx = 0 To dt.Rows.Count - 1
                'デフォは検索コード
                If key = dt.Rows(idx).Item("MsgKey").ToString Then
                    Info.MsgKey = dt.Rows(idx).Item("MsgKey").ToString
                    Info.Message = dt.Rows(idx).Item("Text").ToString
                    Info.Icon = GetIcon(dt.Rows(idx).Item("Icon").ToString)
                    Info.Button = GetButton(dt.Rows(idx).Item("Button").ToString)
                    ' GetDefaultButton returns a MessageBoxResult, which is stored by number in
                    ' the Forms-typed field.
                    Info.DefaultBtn = CType(GetDefaultButton(dt.Rows(idx).Item("DefaultButton").ToString), System.Windows.Forms.MessageBoxDefaultButton)

                    '置き換えようのパラメータが指定されている場合
                    If Not IsNothing(prm) Then
                        For Each ent As DictionaryEntry In prm
                            Info.Message = Info.Message.Replace(ent.Key, ent.Value)
                        Next
                    End If
                    ' Only the first row with the key is used, so later duplicate keys are
                    ' ignored.
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' The exception text becomes the message shown to the user. Any fields already set
            ' from a row before the failure keep their values.
            Info.MsgKey = "ERROR"
            Info.Message = ex.Message
        End Try
        Return Info
    End Function
#End Region

#Region "メッセージIcon"
    ''' <summary>
    ''' メッセージIcon
    ''' </summary>
    ''' <param name="icon"></param>
    ''' <returns></returns>
    ''' <remarks>'Error, Exclamation, Information, Question, Warning NONE</remarks>
    Private Shared Function GetIcon(ByVal icon As String) As System.Windows.Forms.MessageBoxIcon
        ' A numeric string is cast directly, so "16" gives Error. Names are compared in upper
        ' case, so "error" also matches. Any other name, including "None", gives Information.
        Dim ret = System.Windows.Forms.MessageBoxIcon.Information
        'Numeric
        If Common.Text.Com_IsNumeric(icon) Then
            Return CType(CInt(icon), System.Windows.Forms.MessageBoxIcon)
        End If
        'String
        Select Case icon.ToUpper()
            Case "Error".ToUpper()
                ret = MessageBoxIcon.Error
            Case "Exclamation".ToUpper()
                ret = MessageBoxIcon.Exclamation
            Case "Information".ToUpper()
                ret = MessageBoxIcon.Information
            Case "Question".ToUpper()
                ret = MessageBoxIcon.Question
            Case "Warning".ToUpper()
                ret = MessageBoxIcon.Warning
        End Select
        Return ret
    End Function
#End Region

#Region "ボタン"
    ''' <summary>
    ''' ボタン取得
    ''' </summary>
    ''' <param name="button">ボタン</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetButton(ByVal button As String) As System.Windows.Forms.MessageBoxButtons
        ' Only OK and YesNo are recognised by name, and any other name gives OK. A numeric string
        ' such as "4" is cast directly.
        Dim ret = System.Windows.Forms.MessageBoxButtons.OK
        'Numeric
        If Common.Text.Com_IsNumeric(button) Then
            Return CType(CInt(button), System.Windows.Forms.MessageBoxButtons)
        End If
        'String
        Select Case button.ToUpper()
            Case "OK".ToUpper()
                ret = MessageBoxButtons.OK
            Case "YesNo".ToUpper()
                ret = MessageBoxButtons.YesNo
        End Select
        Return ret
    End Function
#End Region

#Region "DefaultBtn"
    ''' <summary>
    ''' DefaultButton取得
    ''' </summary>
    ''' <param name="defaultButton">デフォルトボタン</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetDefaultButton(ByVal defaultButton As String) As System.Windows.MessageBoxResult
        ' Button1 maps to Yes and Button2 to No, and any other name gives OK. A numeric string
        ' such as "7" is cast directly to No.
        Dim ret = System.Windows.MessageBoxResult.OK
        'Numeric
        If Common.Text.Com_IsNumeric(defaultButton) Then
            Return CType(CInt(defaultButton), System.Windows.MessageBoxResult)
        End If
        'String
        Select Case defaultButton.ToUpper()
            Case "Button1".ToUpper()
                ret = MessageBoxResult.Yes
            Case "Button2".ToUpper()
                ret = MessageBoxResult.No
        End Select
        Return ret
    End Function
#End Region

End Class
