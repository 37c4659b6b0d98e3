' Appends timestamped lines to a log file in the application's LogBGRFID\Conn folder, named by day
' of month. Every ErrorLog overload ends in the string-based form, which adds the location and
' CRLF and passes the line to WriteLog. All file errors are swallowed, so logging never throws to
' callers.
Imports System.IO

Namespace SV
Public Class ComLog

	''' <summary>
	''' ErrObjのWriteErrorで使用する時間チェック用
	''' </summary>
	Private Shared mWriteLogTime As String = ""

	' *************************************************************************************
	' 機能説明  エラーログのファイル名を取得します。
	'
	' 戻り値    ログファイルのフルパス（失敗時は空文字）
	' *************************************************************************************
	Private Shared Function getLogFileFullPath() As String

		Dim rtn As String
		Try
			Dim folderName As String = My.Application.Info.DirectoryPath & "\LogBGRFID\Conn"

			' CreateDirectory does nothing if the folder already exists, so it is called on every
			' path lookup.
			My.Computer.FileSystem.CreateDirectory(folderName)

			' Only the day of month is used, so the 7th always maps to 07.log. The same file name
			' recurs each month.
			rtn = folderName & "\" & Now.ToString("dd") & ".log"

		Catch ex As Exception
			' An empty path makes the later File calls throw, and WriteLog catches that.
			rtn = ""
		End Try
		Return rtn

	End Function

	''' <summary>
	''' logファイル書き込みメソッド
	''' </summary>
	''' <param name="strdata">一行のに書き込むデータ</param>

	Public Shared Sub WriteLog(ByVal strdata As String)

		'書き込む１行データ
		Dim line As String

		Dim wrtime As String

		Try
			'書き込み時間取得
			wrtime = Date.Now.ToString("HH:mm:ss") 'DateTime.Now.ToString(日付時刻書式指定子)

			'書き込む時間とデータを合成
			line = Date.Now.ToString("yyyy/MM/dd") & " " & wrtime & " " & strdata

			'ログファイル存在チェック
			If File.Exists(getLogFileFullPath()) Then
				'最終書き込み日チェック
				If File.GetLastWriteTime(getLogFileFullPath()).ToString("yyyyMMdd").Equals(Now.ToString("yyyyMMdd")) = False Then
					File.Delete(getLogFileFullPath())

				End If
			End If
			''Logファイルに一行書き込む
			''日付が古い場合は、LogファイルはDeleteしてからWriteする
			File.AppendAllText(getLogFileFullPath(), line)

		Catch ex As Exception
		End Try

	End Sub
	''' <summary>
	''' エラーログ書込
	''' </summary>
	''' <param name="Message"></param>
	''' <param name="MethodBase"></param>
	''' <remarks></remarks>
	Public Shared Sub ErrorLog(ByVal Message As String, _
							   ByVal MethodBase As System.Reflection.MethodBase)

		' The method's name becomes FuncName and its declaring type's name becomes FrmName.
		ErrorLog(Message, MethodBase.Name, MethodBase.DeclaringType.Name)

	End Sub

	Public Shared Sub ErrorLog(ByVal Ex As Exception, _
							   ByVal MethodBase As System.Reflection.MethodBase)

		ErrorLog(Ex.Message, MethodBase.Name, MethodBase.DeclaringType.Name)

	End Sub

	Public Shared Sub ErrorLogSV(ByVal Ex As Exception, _
							   ByVal MethodBase As System.Reflection.MethodBase)
		' Writes only when the ini program mode is SVMODE; otherwise the exception is silently
		' dropped.
		If ComFunc.getIniPGMode() = ComDef.PG_MODE.SVMODE Then
			ErrorLog(Ex.Message, MethodBase.Name, MethodBase.DeclaringType.Name)

		End If

	End Sub

	''' <summary>
	''' エラーログ書込
	''' </summary>
	''' <param name="Ex"></param>
	''' <param name="FuncName"></param>
	''' <param name="FrmName"></param>
	''' <remarks></remarks>
	Public Shared Sub ErrorLog(ByVal Ex As Exception, _
							   ByVal FuncName As String, _
							   ByVal FrmName As String)

		ErrorLog(Ex.Message, FuncName, FrmName)

	End Sub

	''' <summary>
	''' エラーログ書込
	''' </summary>
	''' <param name="Message"></param>
	''' <param name="FuncName"></param>
	''' <param name="FrmName"></param>
	''' <remarks></remarks>
	Public Shared Sub ErrorLog(ByVal Message As String, _
							   ByVal FuncName As String, _
							   ByVal FrmName As String)

		Dim strdata As String = ""

		' Produces the message, two spaces, then 発生場所:FuncName:FrmName, ending in CRLF.
		strdata &= Message & "  "
		strdata &= "発生場所:" & FuncName & ":" & FrmName

		strdata &= vbCrLf

		WriteLog(strdata)

	End Sub

End Class
End Namespace
