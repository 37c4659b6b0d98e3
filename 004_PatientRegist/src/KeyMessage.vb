' Looks up dialog text by key in POCTMessage.xml in the application base directory and shows it in
' a WPF MessageBox, using the icon, buttons and default button named in the same XML row. The
' ParamArray overloads turn their arguments into a Hashtable keyed "{0}", "{1}" and so on, then
' pass it to the matching Hashtable overload. That overload fetches the row through GetMessage and
' substitutes each key. It then turns literal \n into line breaks and strips any {n} left
' unfilled. Show, ShowAc and ShowForeground differ only in how the box is opened, and
' GetshowMessage builds the same text without showing it. GetMessage rereads the file on every
' call and reports failures inside the returned Item instead of throwing.
Imports System.Data.OleDb
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Environment
Imports System.Windows
Imports System.Windows.Forms
Imports PatientRegist.Common


''' <summary>
''' メッセージ管理クラス
''' </summary>
Public Class KeyMessage

#Region "定数"
    Private Const CLASS_NAME As String = "KeyMessage"           '自身のクラス名
#End Region

#Region "変数"
    ''' <summary>
    ''' Caption passed to every MessageBox opened by Show, ShowAc and ShowForeground.
    ''' </summary>
    Private title As String = "MEQNET SMBG Viewer"   'タイトル
#End Region

#Region "コンストラクタ"
#End Region

#Region "デストラクタ"
#End Region

#Region "プロパティ"
#End Region

#Region "メソッド"

#Region "Public"

    ''' <summary>
    ''' Template for placeholder names: replacing its 0 with an index gives {0}, {1} … {10}, so the
    ''' i-th ParamArray argument fills {i} in the message text.
    ''' </summary>
    Public Const RepChar As String = "{0}"

    ''' <summary>
    ''' メッセージキーを使って表示するラッパーメソッド
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="rep">置換文字列</param>
    Public Function Show(ByVal key As String, ByVal ParamArray rep() As String) As DialogResult

        Dim rtn As DialogResult

        Try
            'メッセージ取得時に置換する文字列を設定する
            Dim prm = New Hashtable
            ' Index i becomes key "{i}"; with rep = ("A", "B") the table holds {0}→A and {1}→B.
            ' Keys never collide because each index is distinct, and an empty ParamArray gives an
            ' empty table, so every placeholder is stripped later.
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            ' Binds to the Hashtable overload, which does the lookup, substitution and display. A
            ' missing file or table does not throw here: GetMessage catches it, and the box shows
            ' the exception text instead.
            rtn = Show(key, prm)

        Catch ex As Exception
            Throw ex
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' メッセージキーを使って表示するラッパーメソッド
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="rep">置換文字列</param>
    Public Function ShowAc(ByVal prmW As Window, ByVal key As String, ByVal ParamArray rep() As String) As DialogResult

        Dim rtn As DialogResult

        Try
            'メッセージ取得時に置換する文字列を設定する
            Dim prm = New Hashtable
            ' Same index-to-{i} mapping as Show; the owner window is passed through unchanged to
            ' the Hashtable overload.
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            rtn = ShowAc(prmW, key, prm)

        Catch ex As Exception
            Throw ex
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Owner-window form of the Hashtable Show: the same substitution, newline and stripping steps,
    ''' but the box is parented to prmWindow.
    ''' </summary>
    Public Function ShowAc(ByVal prmWindow As Window, ByVal key As String, ByVal prm As Hashtable) As DialogResult


        Dim rtn As DialogResult
        Try

            ' GetMessage is called without prm, so substitution happens only in the loop below.
            ' Item.Dispose has an empty body, so Using merely scopes the variable.
            Using clsItem = GetMessage(key)

                If Not IsNothing(prm) Then
                    ' Hashtable enumeration order is not defined, so if a replacement value itself
                    ' contains another placeholder such as {1}, whether that one gets filled
                    ' depends on the order.
                    For Each elem As DictionaryEntry In prm
                        'メッセージテキストの置換を行う
                        clsItem.Message = clsItem.Message.Replace(elem.Key, elem.Value)
                    Next
                End If

                clsItem.Message = clsItem.Message.Replace("\n", System.Environment.NewLine)  '改行コード置換実行
                ' Runs after substitution, so only unfilled slots are removed: "{0} of {1}" with
                ' just "A" supplied ends as "A of ".
                clsItem.Message = Regex.Replace(clsItem.Message, "{[0-9]+}", "")        '消し残りの置換文字列を消す

                ' Icon, buttons and default button come from the XML row. A key with no row
                ' therefore shows an empty message with the Item defaults (no icon, OK button).
                rtn = System.Windows.MessageBox.Show(prmWindow, clsItem.Message, title, clsItem.Button, clsItem.Icon, clsItem.DefaultBtn)

            End Using

        Catch ex As Exception
            Throw ex
        End Try
        Return rtn

    End Function

    ''' <summary>
    ''' MessageBoxメソッドをラッピングします
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="prm">置換する文字列（ついで表示用）入力規則無し</param>
    Public Function Show(ByVal key As String, ByVal prm As Hashtable) As MessageBoxResult

        Dim rtn As MessageBoxResult
        Try

            Using clsItem = GetMessage(key)

                If Not IsNothing(prm) Then
                    For Each elem As DictionaryEntry In prm
                        'メッセージテキストの置換を行う
                        clsItem.Message = clsItem.Message.Replace(elem.Key, elem.Value)
                    Next
                End If

                ' A VB literal "\n" is not an escape, so this matches the two characters backslash
                ' and n as written in the XML text, and each such pair becomes
                ' Environment.NewLine.
                clsItem.Message = clsItem.Message.Replace("\n", System.Environment.NewLine)  '改行コード置換実行
                clsItem.Message = Regex.Replace(clsItem.Message, "{[0-9]+}", "")        '消し残りの置換文字列を消す

                ' Unlike ShowAc, no owner window is passed; the ParamArray overload returns this
                ' result through its DialogResult return type.
                rtn = System.Windows.MessageBox.Show(clsItem.Message, title, clsItem.Button, clsItem.Icon, clsItem.DefaultBtn)

            End Using

        Catch ex As Exception
            Throw ex
        End Try
        Return rtn

    End Function

    ''' <summary>
    ''' メッセージキーを使って表示するラッパーメソッド
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="rep">置換文字列</param>
    ''' <remarks>設定ウィンドウ用（最前面表示）</remarks>
    Public Function ShowForeground(ByVal key As String, ByVal ParamArray rep() As String) As DialogResult

        Dim rtn As DialogResult

        Try
            'メッセージ取得時に置換する文字列を設定する
            Dim prm = New Hashtable
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            ' Same index-to-{i} mapping as Show, handed to the Hashtable ShowForeground.
            rtn = ShowForeground(key, prm)

        Catch ex As Exception
            Throw ex
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' MessageBoxメソッドをラッピングします
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="prm">置換する文字列（ついで表示用）入力規則無し</param>
    ''' <remarks>設定ウィンドウ用（最前面表示）</remarks>
    Public Function ShowForeground(ByVal key As String, ByVal prm As Hashtable) As MessageBoxResult

        Dim rtn As MessageBoxResult
        Try

            Using clsItem = GetMessage(key)

                If Not IsNothing(prm) Then
                    For Each elem As DictionaryEntry In prm
                        'メッセージテキストの置換を行う
                        clsItem.Message = clsItem.Message.Replace(elem.Key, elem.Value)
                    Next
                End If

                clsItem.Message = clsItem.Message.Replace("\n", System.Environment.NewLine)  '改行コード置換実行
                clsItem.Message = Regex.Replace(clsItem.Message, "{[0-9]+}", "")        '消し残りの置換文字列を消す

                ' Only this overload passes MessageBoxOptions.ServiceNotification; otherwise it
                ' matches the Hashtable Show step for step.
                rtn = System.Windows.MessageBox.Show(clsItem.Message, title, clsItem.Button, clsItem.Icon, clsItem.DefaultBtn, System.Windows.MessageBoxOptions.ServiceNotification)

            End Using

        Catch ex As Exception
            Throw ex
        End Try
        Return rtn

    End Function

    ''' <summary>
    ''' メッセージ取得時に置換する文字列を設定する
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="rep">置換文字列</param>
    Public Function GetMessageWithReplace(ByVal key As String, ByVal ParamArray rep() As String) As Item

        Dim rtn As Item

        Try
            Dim prm = New Hashtable
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            ' Here prm goes into GetMessage itself, and the Item comes back as it is. Literal \n
            ' is not converted and unfilled {n} placeholders stay in Message, unlike in the Show
            ' overloads.
            rtn = GetMessage(key, prm)

        Catch ex As Exception
            Throw ex
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Messageデータを返す
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <returns>Messageデータ</returns>
    Public Function GetMessage(ByVal key As String, Optional ByVal prm As Hashtable = Nothing) As Item

        ' Starts with the Item defaults; if no row matches key, these are returned unchanged, with
        ' MsgKey and Message empty.
        Dim rtn As New Item

        Try
            ' メッセージデータをデータセットに格納する
            Dim DSMsg As New DataSet
            ' The file is read from the application base directory on every call, so edits to it
            ' apply without restarting. XmlReadMode.Auto lets ReadXml infer the table layout from
            ' the file.
            DSMsg.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory & "POCTMessage.xml", XmlReadMode.Auto)

            ' メッセージデータテーブル格納
            Dim DTMsg As DataTable = DSMsg.Tables("Message")

            ' Linear scan: the first row whose MsgKey equals key wins, and Exit For ignores later
            ' duplicates. If the file has no Message table, DTMsg is Nothing, which throws here
            ' and lands in the Catch.
            For Row As Integer = 0 To DTMsg.Rows.Count - 1
                If key = DTMsg.Rows(Row)("MsgKey").ToString Then

                    rtn.MsgKey = DTMsg.Rows(Row)("MsgKey").ToString
                    rtn.Message = DTMsg.Rows(Row)("Text").ToString
                    ' The Icon, Button and DefaultButton columns hold text that the Shared
                    ' converters below turn into enums. A missing column throws and is caught
                    ' below.
                    rtn.Icon = GetIcon(DTMsg.Rows(Row)("Icon").ToString)
                    rtn.Button = GetButton(DTMsg.Rows(Row)("Button").ToString)
                    rtn.DefaultBtn = GetDefaultButton(DTMsg.Rows(Row)("DefaultButton").ToString)

                    'メッセージのプレースホルダーを置き換える
                    If IsNothing(prm) Then
                    Else
                        ' This substitution only runs when a caller such as GetMessageWithReplace
                        ' passes prm; the Show paths call GetMessage without it.
                        For Each elem As DictionaryEntry In prm

                            'メッセージテキストの置換を行う
                            rtn.Message = rtn.Message.Replace(elem.Key, elem.Value)
                        Next
                    End If

                    Exit For

                End If

            Next

        Catch ex As Exception
            ' Errors become data: callers get MsgKey "ERROR" and the exception text as Message, so
            ' a Show call displays that text instead of throwing.
            rtn.MsgKey = "ERROR"
            rtn.Message = ex.Message
        End Try

        Return rtn

    End Function


    ''' <summary>
    ''' メッセージアイコン設定文字を列挙型に変換
    ''' </summary>
    ''' <param name="icon">アイコン設定文字</param>
    ''' <returns>変換された列挙型</returns>
    Private Shared Function GetIcon(ByVal icon As String) As MessageBoxIcon

        Dim rtn As MessageBoxIcon
        Try
            ' Information is the result for any name not matched below.
            rtn = MessageBoxIcon.Information

            ' A string that Com_IsNumeric accepts is converted straight to the enum, so the XML
            ' may hold a numeric icon value instead of a name.
            If Com_IsNumeric(icon) Then
                Return icon
            End If

            ' Both sides are upper-cased, so matching ignores case: "warning" and "WARNING" both
            ' give Warning.
            Select Case icon.ToUpper
                Case "Error".ToUpper
                    rtn = MessageBoxIcon.Error
                Case "Exclamation".ToUpper
                    rtn = MessageBoxIcon.Exclamation
                Case "Information".ToUpper
                    rtn = MessageBoxIcon.Information
                Case "Question".ToUpper
                    rtn = MessageBoxIcon.Question
                Case "Warning".ToUpper
                    rtn = MessageBoxIcon.Warning
            End Select

        Catch ex As Exception
            Throw ex
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' ボタン設定文字を列挙型に変換
    ''' </summary>
    ''' <param name="button">ボタン設定文字</param>
    ''' <returns>変換された列挙型</returns>
    Private Shared Function GetButton(ByVal button As String) As MessageBoxButtons

        Dim rtn As MessageBoxButtons
        Try
            ' OK is kept for any name other than OK or YesNo; a numeric string is converted
            ' straight to the enum, as in GetIcon.
            rtn = MessageBoxButtons.OK

            If Com_IsNumeric(button) Then
                Return button
            End If

            Select Case button.ToUpper
                Case "OK".ToUpper
                    rtn = MessageBoxButtons.OK
                Case "YesNo".ToUpper
                    rtn = MessageBoxButtons.YesNo
            End Select

        Catch ex As Exception
            Throw ex
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' デフォルトボタン設定文字を列挙型に変換
    ''' </summary>
    ''' <param name="defaultButton">デフォルトボタン設定文字</param>
    ''' <returns>変換された列挙型</returns>
    Private Shared Function GetDefaultButton(ByVal defaultButton As String) As MessageBoxResult

        Dim rtn As MessageBoxResult
        Try
            ' "Button1" maps to Yes and "Button2" to No, ignoring case; any other non-numeric text
            ' leaves OK, and a numeric string is converted directly.
            rtn = MessageBoxResult.OK

            If Com_IsNumeric(defaultButton) Then
                Return defaultButton
            End If

            Select Case defaultButton.ToUpper
                Case "Button1".ToUpper
                    rtn = MessageBoxResult.Yes
                Case "Button2".ToUpper
                    rtn = MessageBoxResult.No
            End Select

        Catch ex As Exception
            Throw ex
        End Try

        Return rtn

    End Function


    ' ADD 2016/01/28 ダイアログの動作ログ記録 START

    ''' <summary>
    ''' メッセージキーを使って文を作成する
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="rep">置換文字列</param>
    Public Function GetshowMessage(ByVal key As String, ByVal ParamArray rep() As String) As String

        Dim rtn As String

        Try
            'メッセージ取得時に置換する文字列を設定する
            Dim prm = New Hashtable
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            ' Gives the same final text that the Show overloads would display, but as a string
            ' without opening a dialog, so the wording can be recorded.
            rtn = GetMessageOnly(key, prm)

        Catch ex As Exception
            Throw ex
        End Try

        Return rtn
    End Function

    ''' <summary>
    ''' 表示するメッセージを作成
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="prm">置換文字列</param>
    Private Function GetMessageOnly(ByVal key As String, ByVal prm As Hashtable) As String

        Dim rtn As String
        Dim rtnMsg As String = ""

        Try
            rtn = ""

            Using clsItem = GetMessage(key)

                If Not IsNothing(prm) Then

                    For Each elem As DictionaryEntry In prm

                        'メッセージテキストの置換を行う
                        clsItem.Message = clsItem.Message.Replace(elem.Key, elem.Value)

                    Next
                End If

                ' Newline conversion and placeholder stripping act on this local copy, leaving the
                ' Item's Message with only the substitutions applied.
                rtnMsg = clsItem.Message
                rtnMsg = rtnMsg.Replace("\n", System.Environment.NewLine)  '改行コード置換実行
                rtn = Regex.Replace(rtnMsg, "{[0-9]+}", "")        '消し残りの置換文字列を消す

            End Using

        Catch ex As Exception
            Throw ex
        End Try

        Return rtn
    End Function

    ' ADD 2016/01/28 ダイアログの動作ログ記録 END

#End Region

#Region "Private"

#End Region

#Region "プライベート"


#End Region

#End Region

#Region "キーメッセージクラス"

    ''' <summary>
    ''' アイテムデータクラス
    ''' </summary>
    Public Class Item
        Implements IDisposable

#Region "変数"

        ''' <summary>
        ''' The matched key, or "ERROR" after a failed lookup; it stays empty when no row matched.
        ''' </summary>
        Public MsgKey As String = ""
        Public Message As String = ""
        Public Icon As MessageBoxIcon = MessageBoxIcon.None
        Public Button As MessageBoxButtons = MessageBoxButtons.OK
        Public DefaultBtn As MessageBoxDefaultButton = MessageBoxResult.Yes

#End Region

#Region "コンストラクタ"

#End Region

#Region "デストラクタ"

#End Region

#Region "プロパティ"

#End Region

#Region "メソッド"

#Region "Public"
        ''' <summary>
        ''' Empty body: Item holds only strings and enums, so disposing it merely ends the Using
        ''' scope.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose

        End Sub

#End Region

#End Region

    End Class

#End Region

End Class
