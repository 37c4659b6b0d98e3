' Supplies the on-screen texts and display timings for a blood glucose meter data transfer: a
' title, a message and a caution note for each of the standby, transferring and completed stages,
' plus four error texts. Each text getter asks GetMessage for text by key and falls back to its
' built-in constant when the result is empty. The two timer getters read a setting from Lock.xml
' in the application base directory and fall back to fixed defaults when it is missing or not a
' number. No state is shared between calls, so the getters can be called in any order, and the
' file is read again on every timer lookup.
Imports System.Resources
Imports System.Xml

Public Class LockMessage

    ' タイトル
    Private Const TITLE_1 As String = "Data transfer standby "
    Private Const TITLE_2 As String = "Transferring data "
    Private Const TITLE_3 As String = "Data transfer is completed. "

    ' メッセージ
    Private Const MESSAGE_1 As String = "Connect the blood glucose meter with the cable. "
    Private Const MESSAGE_2 As String = "Transferring data. Please wait…"
    Private Const MESSAGE_3 As String = "Data transfer is completed. Disconnect the cable."

    ' 注意書き
    Private Const SUB_MESSAGE_1 As String = "*Some meters need to be turned on after being connected. If a message appears or data cannot be uploaded, contact the person in charge. "
    Private Const SUB_MESSAGE_2 As String = "*Do not disconnect the cable halfway through."
    Private Const SUB_MESSAGE_3 As String = "*If an error message appears, contact the person in charge. "

    ' エラーメッセージ
    Private Const ERR_MESSAGE_1 As String = "Patient with this blood glucose meter serial number is not registered. Data is not saved. "
    Private Const ERR_MESSAGE_2 As String = "Data with a future date exists in this blood glucose meter. Data is not saved. "
    Private Const ERR_MESSAGE_3 As String = "Reset measurement date data exists in this blood glucose meter. "
    Private Const ERR_MESSAGE_4 As String = "Measurement date in this blood glucose meter may not be correct. Data is not saved. "

    ' ============================================================================================================================
    '   変数定義
    ' -------------------------------
    '   変数      初期値     
    ' -------------------------------
    '   待機時間  5秒
    '   エラー時　15秒
    ' ----------------------------------------------------------------------------------------------------------------------------
    Private InitWaitSeconds As Integer = 5
    Private InitErrMsgSeconds As Integer = 15
    ' ============================================================================================================================


    ' ************************************************************************************************
    '   タイトル１取得
    ' ************************************************************************************************
    Public Function GetTitle1() As String

        ' VB string comparison treats Nothing as equal to "". So an empty result and a Nothing
        ' result both select the constant below.
        Dim Msg As String = GetMessage("Title1")

        If Msg = "" Then
            Msg = TITLE_1
        End If

        GetTitle1 = Msg

    End Function

    ' ************************************************************************************************
    '   タイトル２取得
    ' ************************************************************************************************
    Public Function GetTitle2() As String

        ' This uses the same lookup-then-fallback pattern as GetTitle1. Only the key and the
        ' constant differ, and the same holds for every text getter down to
        ' GetErrMsgRevisionDataErr.
        Dim Msg As String = GetMessage("Title2")

        If Msg = "" Then
            Msg = TITLE_2
        End If

        GetTitle2 = Msg
    End Function

    ' ************************************************************************************************
    '   タイトル３取得
    ' ************************************************************************************************
    Public Function GetTitle3() As String

        Dim Msg As String = GetMessage("Title3")

        If Msg = "" Then
            Msg = TITLE_3
        End If

        GetTitle3 = Msg
    End Function

    ' ************************************************************************************************
    '   メッセージ１取得
    ' ************************************************************************************************
    Public Function GetMessage1() As String

        Dim Msg As String = GetMessage("Message1")

        If Msg = "" Then
            Msg = MESSAGE_1
        End If

        GetMessage1 = Msg

    End Function

    ' ************************************************************************************************
    '   メッセージ２取得
    ' ************************************************************************************************
    Public Function GetMessage2() As String

        Dim Msg As String = GetMessage("Message2")

        If Msg = "" Then
            Msg = MESSAGE_2
        End If

        GetMessage2 = Msg
    End Function

    ' ************************************************************************************************
    '   メッセージ３取得
    ' ************************************************************************************************
    Public Function GetMessage3() As String

        Dim Msg As String = GetMessage("Message3")

        If Msg = "" Then
            Msg = MESSAGE_3
        End If

        GetMessage3 = Msg
    End Function

    ' ************************************************************************************************
    '   サブメッセージ１取得
    ' ************************************************************************************************
    Public Function GetSubMessage1() As String

        Dim Msg As String = GetMessage("SubMessage1")

        If Msg = "" Then
            Msg = SUB_MESSAGE_1
        End If

        GetSubMessage1 = Msg

    End Function

    ' ************************************************************************************************
    '   サブメッセージ２取得
    ' ************************************************************************************************
    Public Function GetSubMessage2() As String

        Dim Msg As String = GetMessage("SubMessage2")

        If Msg = "" Then
            Msg = SUB_MESSAGE_2
        End If

        GetSubMessage2 = Msg
    End Function

    ' ************************************************************************************************
    '   サブメッセージ３取得
    ' ************************************************************************************************
    Public Function GetSubMessage3() As String

        Dim Msg As String = GetMessage("SubMessage3")

        If Msg = "" Then
            Msg = SUB_MESSAGE_3
        End If

        GetSubMessage3 = Msg
    End Function

    ' ************************************************************************************************
    '   未登録エラーメッセージ取得
    ' ************************************************************************************************
    Public Function GetErrMsgUnRegistPatient() As String

        ' The key-to-constant pairing here is what links the unregistered-patient case to
        ' ERR_MESSAGE_1. The other three error getters pair ErrMessage2 to ErrMessage4 the same
        ' way.
        Dim Msg As String = GetMessage("ErrMessage1")

        If Msg = "" Then
            Msg = ERR_MESSAGE_1
        End If

        GetErrMsgUnRegistPatient = Msg
    End Function

    ' ************************************************************************************************
    '   未来データエラーメッセージ取得
    ' ************************************************************************************************
    Public Function GetErrMsgFutureDataErr() As String

        Dim Msg As String = GetMessage("ErrMessage2")

        If Msg = "" Then
            Msg = ERR_MESSAGE_2
        End If

        GetErrMsgFutureDataErr = Msg
    End Function

    ' ************************************************************************************************
    '   初期データエラーメッセージ取得
    ' ************************************************************************************************
    Public Function GetErrMsgResetDataErr() As String

        Dim Msg As String = GetMessage("ErrMessage3")

        If Msg = "" Then
            Msg = ERR_MESSAGE_3
        End If

        GetErrMsgResetDataErr = Msg
    End Function

    ' ************************************************************************************************
    '   改ざんデータエラーメッセージ取得
    ' ************************************************************************************************
    Public Function GetErrMsgRevisionDataErr() As String

        Dim Msg As String = GetMessage("ErrMessage4")

        If Msg = "" Then
            Msg = ERR_MESSAGE_4
        End If

        GetErrMsgRevisionDataErr = Msg
    End Function

    ' ************************************************************************************************
    '   メッセージ表示のタイマー秒数取得
    ' ************************************************************************************************
    Public Function GetMessageTimer() As Integer
        ' The default is assigned before the lookup so that the Return still has a value if the
        ' conversion is skipped by an exception.
        Dim timer As Integer = InitWaitSeconds
        ' An empty string comes back when Lock.xml, its Setting table or the WaitSeconds row is
        ' missing.
        Dim ws As String = GetSettingValue("WaitSeconds")
        Try
            ' CType of a numeric string converts it, so "10" gives 10. An empty or non-numeric
            ' string, or one too large for Integer, throws, and the Catch restores 5. Negative or
            ' zero values are not rejected here.
            timer = CType(ws, Integer)
        Catch ex As Exception
            timer = InitWaitSeconds
        End Try

        Return timer

    End Function

    ' ************************************************************************************************
    '   エラーメッセージ表示のタイマー秒数取得
    ' ************************************************************************************************
    Public Function GetErrMessageTimer() As Integer
        Dim timer As Integer = InitErrMsgSeconds
        ' This applies the same parsing rules as GetMessageTimer, under the key ErrorShowSeconds,
        ' with 15 as the fallback.
        Dim ws As String = GetSettingValue("ErrorShowSeconds")
        Try
            timer = CType(ws, Integer)
        Catch ex As Exception
            timer = InitErrMsgSeconds
        End Try

        Return timer

    End Function

    ' ************************************************************************************************
    '   設定の取得
    ' ************************************************************************************************
    Private Function GetSettingValue(ByVal Key As String) As String

        ' The value stays "" unless a matching row is found, and that empty result is what tells
        ' both timer getters to use their defaults.
        Dim value As String = ""
        Dim i As Integer
        Try

            Dim ds As New DataSet
            Dim xmlSettings As New XmlReaderSettings
            ' Prohibiting DTDs and clearing the resolver stops the reader from processing document
            ' type declarations or resolving external resources while it loads the settings file.
            xmlSettings.DtdProcessing = DtdProcessing.Prohibit
            xmlSettings.XmlResolver = Nothing
            ' The file is opened again on every call, so an edit to Lock.xml takes effect at the
            ' next timer lookup. The Using block closes the reader before the table is searched.
            Using xr As XmlReader = XmlReader.Create(System.AppDomain.CurrentDomain.BaseDirectory + "Lock.xml", xmlSettings)
                ' XmlReadMode.Auto lets the DataSet infer its tables from the elements. Repeated
                ' Setting elements with Key and Value children become the Setting table with those
                ' columns.
                Call ds.ReadXml(xr, XmlReadMode.Auto)
            End Using

            ' If the file has no Setting elements, this is Nothing and the loop below throws. The
            ' Catch then turns that into an empty result.
            Dim dt_rep As DataTable = ds.Tables("Setting")

            For i = 0 To dt_rep.Rows.Count - 1
                ' The comparison is exact and case-sensitive, and the first matching row wins, so
                ' later rows with the same Key are ignored.
                If Key = dt_rep.Rows(i)("Key").ToString Then
                    ' An empty Value element can load as DBNull, and CStr on DBNull throws, which
                    ' also ends in the Catch and returns "".
                    value = CStr(dt_rep.Rows(i)("Value"))
                    Exit For
                End If
            Next
        Catch ex As Exception
            value = ""
        End Try

        GetSettingValue = value
    End Function

    ' ************************************************************************************************
    '   メッセージ取得
    ' ************************************************************************************************
    Private Function GetMessage(ByVal key As String) As String

        ' GetMessage returns the Message of this Item, which starts as an empty string.
        Dim Item As New DorveTec.LockMessage.Item

        Try

            ' Returning here ends the method with an empty string, so the key argument is not
            ' consulted. Each public text getter therefore receives "" and returns its constant.
            Return ""

        Catch ex As Exception

            ' This path is reached only through an exception. It tags the Item with "ERROR" and
            ' leaves Message empty, so the caller still falls back to its constant.
            Item.MsgKey = "ERROR"
            Item.Message = ""

        End Try

        GetMessage = Item.Message


    End Function

    ' ============================================================================================================================
    '   Class
    ' ============================================================================================================================
    Public Class Item : Implements IDisposable

        ''' <summary>
        ''' This holds a key and message pair. Both fields start as empty strings, which is what
        ''' GetMessage returns when nothing else is assigned.
        ''' </summary>
        Public MsgKey As String = ""
        Public Message As String = ""

        ' ****************************************************************************************
        '   リソース解放
        ' ****************************************************************************************
        Public Sub Dispose() Implements System.IDisposable.Dispose

        End Sub

    End Class
End Class
