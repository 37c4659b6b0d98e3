' Loads message definitions by key from POCTMessage.xml in the application base directory and
' turns them into WPF message boxes or plain strings. Every public entry point goes through
' GetMessage, which reads the XML afresh and builds an Item, using GetIcon, GetButton and
' GetDefaultButton to map the Icon, Button and DefaultButton columns. The ParamArray overloads
' turn their arguments into a table of {0}, {1}, and so on. The Hashtable overloads substitute
' those placeholders, turn literal \n into line breaks and strip any placeholder left unfilled
' before display. Apart from the fixed caption, no state is kept between calls.
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Forms

''' <summary>
''' メッセージ管理クラス
''' </summary>
''' <remarks></remarks>
Public Class KeyMessage
    Private Const CLASS_NAME As String = "KeyMessage"
    Public Const RepChar As String = "{0}"
    ''' <summary>
    ''' Caption shown on every message box raised by this class.
    ''' </summary>
    Dim title As String = "MEQNET SMBG Viewer"

    ''' <summary>
    ''' メッセージを返す(置換文字有り）
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="rep">置き換えたい文字列</param>
    ''' <returns>メッセージ</returns>
    ''' <remarks></remarks>
    Public Function Show(ByVal key As String, ByVal ParamArray rep() As String) As DialogResult
        Try
            Dim prm As New Hashtable
            ' Maps argument i to placeholder {i}: RepChar is {0} with its 0 swapped for the index,
            ' so rep("A","B") gives {0}→A and {1}→B. An empty rep gives an empty table, and the
            ' message is shown with its placeholders stripped.
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            'メッセージの表示
            Return Show(key, prm)

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#Region "メッセージボックスを親ウィンドウの中央に表示"
    ''' <summary>
    ''' Same placeholder mapping as Show, but the box is given prmW as its owner window.
    ''' </summary>
    Public Function ShowAc(ByVal prmW As Window, ByVal key As String, ByVal ParamArray rep() As String) As DialogResult
        Try
            Dim prm As New Hashtable
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            'メッセージの表示
            Return ShowAc(prmW, key, prm)

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' メッセージの表示
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="prm">置き換えたい文字リスト</param>
    ''' <returns>OK</returns>
    Public Function ShowAc(ByVal prmWindow As Window, ByVal key As String, ByVal prm As Hashtable) As DialogResult
        Try
            ' GetMessage is called without parameters, so substitution, line-break conversion and
            ' placeholder stripping all run below in that order.
            Using tmpMsg As Item = GetMessage(key)

                If Not IsNothing(prm) Then
                    For Each _Param As DictionaryEntry In prm
                        ' Keys are placeholder texts such as {0}, and every occurrence of each one
                        ' in the message is replaced.
                        tmpMsg.Message = tmpMsg.Message.Replace(_Param.Key, _Param.Value)
                    Next
                End If

                ' The XML text stores line breaks as the two characters backslash and n. VB string
                ' literals have no escapes, so this matches that literal pair.
                tmpMsg.Message = tmpMsg.Message.Replace("\n", Environment.NewLine)

                ' Removes placeholders that no argument filled: "Patient {0} in {1}" with only
                ' rep("X") ends as "Patient X in ".
                tmpMsg.Message = Regex.Replace(tmpMsg.Message, "{[0-9]+}", "")

                ' An unknown key reaches here with an empty message. A read failure reaches here
                ' with the exception text, because GetMessage returns errors instead of throwing
                ' them.
                Return System.Windows.MessageBox.Show(prmWindow, tmpMsg.Message, title, tmpMsg.Button, tmpMsg.Icon, tmpMsg.DefaultBtn)
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
    ''' <summary>
    ''' メッセージの表示
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="prm">置き換えたい文字リスト</param>
    ''' <returns>OK</returns>
    Public Function Show(ByVal key As String, ByVal prm As Hashtable) As MessageBoxResult
        Try
            ' Same steps as ShowAc, but with no owner window.
            Using tmpMsg As Item = GetMessage(key)

                If Not IsNothing(prm) Then
                    For Each _Param As DictionaryEntry In prm
                        tmpMsg.Message = tmpMsg.Message.Replace(_Param.Key, _Param.Value)
                    Next
                End If

                tmpMsg.Message = tmpMsg.Message.Replace("\n", Environment.NewLine)

                tmpMsg.Message = Regex.Replace(tmpMsg.Message, "{[0-9]+}", "")

                Return System.Windows.MessageBox.Show(tmpMsg.Message, title, tmpMsg.Button, tmpMsg.Icon, tmpMsg.DefaultBtn)
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function ShowForeground(ByVal key As String, ByVal ParamArray rep() As String) As DialogResult
        Try
            Dim prm As New Hashtable
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            'メッセージの表示
            Return ShowForeground(key, prm)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function ShowForeground(ByVal key As String, ByVal prm As Hashtable) As MessageBoxResult
        Try
            Using tmpMsg As Item = GetMessage(key)

                If Not IsNothing(prm) Then
                    For Each _Param As DictionaryEntry In prm
                        tmpMsg.Message = tmpMsg.Message.Replace(_Param.Key, _Param.Value)
                    Next
                End If

                tmpMsg.Message = tmpMsg.Message.Replace("\n", Environment.NewLine)
                tmpMsg.Message = Regex.Replace(tmpMsg.Message, "{[0-9]+}", "")
                ' ServiceNotification asks Windows to show the box on the active desktop, so it is
                ' not tied to any window of this process.
                Return System.Windows.MessageBox.Show(tmpMsg.Message, title, tmpMsg.Button, tmpMsg.Icon, tmpMsg.DefaultBtn, System.Windows.MessageBoxOptions.ServiceNotification)
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike the Show family, this passes the placeholder table into GetMessage. The returned Item
    ''' has its placeholders filled but keeps literal \n pairs and any unfilled placeholders.
    ''' </summary>
    Public Function GetMessageWithReplace(ByVal key As String, ByVal ParamArray rep() As String) As Item
        Try

            Dim prm As Hashtable
            prm = New Hashtable
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            Return GetMessage(key, prm)

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' メッセージのXMLロード
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="prm">置き換え文字</param>
    ''' <returns></returns>
    Public Function GetMessage(ByVal key As String, Optional ByVal prm As Hashtable = Nothing) As Item

        Dim retValue As Item
        retValue = New Item

        Try
            Dim ds As New DataSet
            ' The file is read again on every call, so edits to it take effect without a restart.
            ' A missing file or a missing Message table (dt is Nothing) ends in the Catch below.
            ds.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory & "POCTMessage.xml", XmlReadMode.Auto)
            Dim dt As DataTable = ds.Tables("Message")
            ' Linear scan in which the first row whose MsgKey equals key wins. With no match,
            ' retValue keeps its defaults: empty MsgKey and Message, icon None and an OK button.
            For i As Integer = 0 To dt.Rows.Count - 1

                'キーが同じならメッセージを返す
                If key = dt.Rows(i).Item("MsgKey").ToString Then

                    retValue.MsgKey = dt.Rows(i).Item("MsgKey").ToString
                    retValue.Message = dt.Rows(i).Item("Text").ToString
                    retValue.Icon = GetIcon(dt.Rows(i).Item("Icon").ToString)
                    retValue.Button = GetButton(dt.Rows(i).Item("Button").ToString)
                    retValue.DefaultBtn = GetDefaultButton(dt.Rows(i).Item("DefaultButton").ToString)

                    If IsNothing(prm) Then
                        Exit For
                    End If

                    ' Substitution here leaves literal \n pairs and unfilled placeholders
                    ' untouched.
                    For Each _Param As DictionaryEntry In prm
                        retValue.Message = retValue.Message.Replace(_Param.Key, _Param.Value)
                    Next

                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Errors, including those rethrown by GetIcon, GetButton and GetDefaultButton, are
            ' reported in the Item instead of thrown. Display callers therefore show a box
            ' carrying the exception text, and any fields already copied from a matching row are
            ' kept.
            retValue.MsgKey = "ERROR"
            retValue.Message = ex.Message
        End Try


        Return retValue
    End Function

    ''' <summary>
    ''' アイコン取得
    ''' 文字→MessageBoxIconへの変換
    ''' </summary>
    ''' <param name="icon">アイコン種類</param>
    ''' <returns>MessageBoxIcon</returns>
    ''' <remarks></remarks>
    Private Shared Function GetIcon(ByVal icon As String) As MessageBoxIcon
        ' Asterisk is the fallback for unrecognised names. Numeric text is cast straight to the
        ' enum, so a number outside the named icons is passed on as it is.
        GetIcon = MessageBoxIcon.Asterisk
        Try
            If Common.Text.Com_IsNumeric(icon) = True Then
                Return CType(icon, MessageBoxIcon)
            Else
                ' Names match regardless of case because both sides are upper-cased, so
                ' "information" and "INFORMATION" both give Information.
                Select Case icon.ToUpper
                    Case "Error".ToUpper
                        GetIcon = MessageBoxIcon.Error
                    Case "Exclamation".ToUpper
                        GetIcon = MessageBoxIcon.Exclamation
                    Case "Information".ToUpper
                        GetIcon = MessageBoxIcon.Information
                    Case "Question".ToUpper
                        GetIcon = MessageBoxIcon.Question
                    Case "Warning".ToUpper
                        GetIcon = MessageBoxIcon.Warning
                End Select
                Return GetIcon
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' ボタン選択の取得
    ''' 文字列→MessageBoxButtonsへの変換
    ''' </summary>
    ''' <param name="button">ボタンの種類</param>
    ''' <returns>MessageBoxButtons</returns>
    ''' <remarks></remarks>
    Private Shared Function GetButton(ByVal button As String) As MessageBoxButtons
        ' Only OK and YesNo are recognised by name, and any other text falls back to OK. Numeric
        ' text is cast directly.
        GetButton = MessageBoxButtons.OK
        Try
            If Common.Text.Com_IsNumeric(button) = True Then
                Return CType(button, MessageBoxButtons)
            Else
                Select Case button.ToUpper
                    Case "OK".ToUpper
                        GetButton = MessageBoxButtons.OK
                    Case "YesNo".ToUpper
                        GetButton = MessageBoxButtons.YesNo
                End Select
                Return GetButton
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' デフォルト選択の取得
    ''' </summary>
    ''' <param name="defaultButton">デフォルト選択</param>
    ''' <returns>MessageBoxResult</returns>
    ''' <remarks></remarks>
    Private Shared Function GetDefaultButton(ByVal defaultButton As String) As MessageBoxResult
        ' The result is stored in Item.DefaultBtn and handed to MessageBox.Show as the default
        ' result, so Button1 preselects Yes and Button2 No. Any other text leaves OK.
        GetDefaultButton = MessageBoxResult.OK
        Try
            If Common.Text.Com_IsNumeric(defaultButton) = True Then
                Return CType(defaultButton, MessageBoxResult)
            Else
                Select Case defaultButton.ToUpper
                    Case "Button1".ToUpper
                        GetDefaultButton = MessageBoxResult.Yes
                    Case "Button2".ToUpper
                        GetDefaultButton = MessageBoxResult.No
                End Select
                Return GetDefaultButton
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' メッセージ取得
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <returns>メッセージ</returns>
    ''' <remarks></remarks>
    Public Function GetshowMessage(ByVal key As String, ByVal ParamArray rep() As String) As String

        Try
            ' Builds the same {i} table as Show, but returns the finished text without showing any
            ' box.
            Dim prm As New Hashtable
            For i As Integer = 0 To rep.Length - 1
                prm.Add(RepChar.Replace("0", i.ToString), rep(i))
            Next

            Return GetMessageOnly(key, prm)

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' メッセージのXMLロード
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="prm">置き換え文字</param>
    ''' <returns></returns>
    Private Function GetMessageOnly(ByVal key As String, ByVal prm As Hashtable) As String

        Dim tmpMsg As String

        Try
            tmpMsg = ""
            ' Applies the same substitution, line-break conversion and stripping steps as the Show
            ' methods, but to a plain string.
            Using tmp As Item = GetMessage(key)
                tmpMsg = tmp.Message
                If Not IsNothing(prm) Then
                    For Each _Param As DictionaryEntry In prm
                        tmpMsg = tmpMsg.Replace(_Param.Key, _Param.Value)
                    Next
                End If

                tmpMsg = tmpMsg.Replace("\n", Environment.NewLine)
                tmpMsg = Regex.Replace(tmpMsg, "{[0-9]+}", "")

            End Using
            Return tmpMsg

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Carries one message definition. Dispose does nothing; IDisposable lets callers hold an Item
    ''' in a Using block.
    ''' </summary>
    Public Class Item
        Implements IDisposable
        Public MsgKey As String = ""
        Public Message As String = ""
        Public Icon As MessageBoxIcon = MessageBoxIcon.None
        Public Button As MessageBoxButtons = MessageBoxButtons.OK
        ''' <summary>
        ''' Set from a MessageBoxResult value because GetDefaultButton produces that type and the
        ''' Show methods pass it back as the default result.
        ''' </summary>
        Public DefaultBtn As MessageBoxDefaultButton = MessageBoxResult.Yes

        Public Sub Dispose() Implements System.IDisposable.Dispose

        End Sub
    End Class

End Class
