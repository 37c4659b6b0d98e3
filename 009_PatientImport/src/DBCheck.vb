' Decides whether the database status check is switched on and, if it is, whether the status reads
' "1". Settings are read from SVDBCheck.config in the application base directory through
' DataSet.ReadXml. IsDBCheckOn reads env/SVDbCheckFlg. IsDBStatusOn takes whichever of DbchkPath_1
' or DbchkPath_2 names this machine as its host. It opens that path with Common.DBCommon and reads
' DB_STATUS from the first row of INF_DB_STATUS. Each public method catches its own failures and
' returns False instead of throwing.
Imports System.Net

Public Class DBCheck

    Implements IDisposable

    ''' <summary>
    ''' The file name is added straight onto BaseDirectory, which relies on that directory ending in
    ''' a separator.
    ''' </summary>
    Dim _ConfigFileName As String = "SVDBCheck.config"


    ''' <summary>
    ''' 常時接続中かを確認する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsDBStatusOn() As Boolean

        Try

            Dim ObjDbPath As String = GetDBCheckPath()

            ' If neither configured path belongs to this machine, the status is not checked and
            ' the result is False.
            If ObjDbPath = "" Then
                Return False
            End If


            Using DB As New Common.DBCommon
                DB.SetMdb(ObjDbPath)
                ' ConnectNew opens the SetMdb path (Connect opens only SMBG.config's dbPath).
                DB.ConnectNew()
                '状態の更新を確認

                Dim cmd_CState As String = GetDBStatus(DB)
                ' Only the exact text "1" counts as on. Returning inside Using still disposes the
                ' connection object.
                If cmd_CState = "1" Then
                    Return True
                End If
            End Using

        Catch ex As Exception
        End Try

        Return False
    End Function

    Private Function GetDBStatus(prmDb As Common.DBCommon) As String
        Dim RetData As String = ""

        Try

            Dim StrSQL As String = "SELECT * FROM INF_DB_STATUS"

            Dim DT_Check As DataTable = prmDb.GetDataTable(StrSQL, False)
            ' Only the first row is read. An empty table leaves "", which IsDBStatusOn treats as
            ' off.
            If DT_Check.Rows.Count > 0 Then
                RetData = Frm_PatientImport.NullConvertNothing(DT_Check.Rows(0)("DB_STATUS"))

            End If

            Return RetData
        Catch ex As Exception
        End Try

        Return RetData

    End Function

    Private Function GetDBCheckPath()
        Dim RetData As String = ""

        Try
            Dim IpList As System.Net.IPAddress()

            Dim HostName As String = System.Environment.MachineName

            ' This machine's addresses are collected so that a path whose host is written as an IP
            ' address can still be matched.
            IpList = System.Net.Dns.GetHostAddresses(HostName)

            Dim DbChkPath1 As String = GetValueBySettingConfig("env", "DbchkPath_1")
            Dim DbChkPath1Host As String = getIPAddrOrHostNameByMDBPath(DbChkPath1)


            Dim DbChkPath2 As String = GetValueBySettingConfig("env", "DbchkPath_2")
            Dim DbChkPath2Host As String = getIPAddrOrHostNameByMDBPath(DbChkPath2)


            ' Path 1 is tested first, so if both paths name this machine, path 1 is used.
            If HasMashineName(DbChkPath1Host, HostName, IpList) Then
                RetData = DbChkPath1

            ElseIf HasMashineName(DbChkPath2Host, HostName, IpList) Then
                RetData = DbChkPath2
            Else
                'どちらのパスにもホストが無い場合は空白を返し、DB更新確認は行わない
            End If

            Return RetData
        Catch ex As Exception
        End Try

        Return ""

    End Function

    Private Function HasMashineName(prmHost As String, prmMachineName As String, prmAddress() As IPAddress) As Boolean
        Dim RetData As Boolean = False
        Try


            ' The configured host must match MachineName ignoring letter case, or match an
            ' address's ToString text.
            If String.Equals(prmHost, prmMachineName, StringComparison.OrdinalIgnoreCase) Then
                RetData = True
            End If

            If RetData = False Then
                For Each oAdress In prmAddress

                    ' Address text must match exactly. A failure inside the loop is caught and
                    ' gives the result found so far.
                    If prmHost.Equals(oAdress.ToString) Then
                        RetData = True
                        Exit For
                    End If
                Next
            End If

            Return RetData
        Catch ex As Exception
        End Try

        Return RetData
    End Function

    Private Function getIPAddrOrHostNameByMDBPath(strDBPath As String) As String
        Dim result As String

        Dim strIPAddrOrHostName As String
        Dim errorMessage As String
        Dim strSplits() As String = {"\\"}
        Dim strListStartWithBackSlash() As String

        Try
            'mdb パスが "\\" 始まる場合とそうでない場合がある。
            If strDBPath.IndexOf("\\") = 0 Then
                '"\\"始まりのパス です。 "\\"で分解し、2要素目の値を"\"で分解し、1要素目として 1.2.3.4 or Hostname の用に取り出す
                strListStartWithBackSlash = strDBPath.Split(strSplits, System.StringSplitOptions.None)
                strIPAddrOrHostName = strListStartWithBackSlash(1).Split("\")(0)

            Else
                'IPAddress もしくは HostName自体の挙動
                strIPAddrOrHostName = Net.Dns.GetHostName
            End If
            result = strIPAddrOrHostName

            Return result
        Catch ex As Exception
            Return ""
        End Try

    End Function


    Public Function IsDBCheckOn() As Boolean

        Try

            'DbChcek有無を確認する
            Dim sDBChkFlg As String = GetDBCheck()
            ' GetDBCheck upper-cases the setting, so "on", "On" and "ON" all count. Any other
            ' value, or a missing one, gives False.
            If sDBChkFlg = "ON" Then
                Return True
            End If

        Catch ex As Exception
        End Try

        Return False
    End Function

    'DBチェック設定を取得する。
    Private Function GetDBCheck() As String
        Dim RetData As String = ""
        Try
            '結果のチェック
            RetData = GetValueBySettingConfig("env", "SVDbCheckFlg")

            Return RetData.ToUpper

        Catch ex As Exception
        End Try

        Return RetData

    End Function

    Private Function GetValueBySettingConfig(section As String, key As String) As String
        Try

            Dim strFilePath As String = System.AppDomain.CurrentDomain.BaseDirectory

            Dim ds As New DataSet()
            ds.ReadXml(strFilePath & _ConfigFileName, XmlReadMode.Auto)

            ' ReadXml puts every section's add elements in one shared table, linked to its section
            ' through the relation section & "_add". The Select can therefore find a key from any
            ' section, and the parent-row check below keeps only the one under the requested
            ' section. A missing section makes Rows(0) throw, which gives "".
            Dim rows As DataRow() = ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")

            For Each row As DataRow In rows
                Dim parentRow As DataRow
                parentRow = row.GetParentRow(section & "_add")

                If IsNothing(parentRow) = False Then
                    If section = parentRow.Table.TableName Then
                        Return row("Value")
                    End If
                End If

            Next

        Catch ex As Exception
            Return ""
        End Try

        Return ""
    End Function

#Region " Dispose用 "
    ' 重複する呼び出しを検出するには
    Private disposedValue As Boolean = False            ' 重複する呼び出しを検出するには

    ' IDisposableを実装するようにこのコードを追加してください。
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The class holds no resources, so Dispose only sets the flag.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub


    ' このコードは Visual Basic によって追加されました。
    ' 正しく実装できるように、Dispose(ByVal disposing As Boolean) の上にコードを記述してください。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
