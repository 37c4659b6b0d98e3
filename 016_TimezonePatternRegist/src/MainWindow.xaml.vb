' Hosts the pattern registration dialog. Display opens the database connection, publishes it to
' BaseDao.DB, shows TimezonePatternListView modally over a TimezonePatternListViewModel, and on
' save copies the chosen pattern ID and a comma-joined zone string into PatternId and ReturnValue.
' The soft keyboard flag lives in a shared field that two instance properties recompute, so it can
' be read without a MainWindow instance.
Imports LogLib

Public Class MainWindow
    Private Const CLASS_NAME As String = "MainWindow"
    Public Const TimezonePatternRegistPgName As String = "Register dietary conditions"
    '-----プロパティ:Pattern ID-----
    Public PatternId As String
    '-----プロパティ:表示項目-----
    Public ReturnValue As String

    '-----変質:DB-----
    Public Shared Property DB As Common.DBCommon
    '-----変数:OSバージョン-----
    Private _IsMachineOs8 As Boolean = False
    '-----プロパティ:IsMachineOs8-----
    Public Property IsMachineOs8 As Boolean
        Get
            Return _IsMachineOs8
        End Get
        Set(value As Boolean)
            _IsMachineOs8 = value
            SetSoftKeyBoardOpen()
        End Set
    End Property
    '-----プロパティ:ソフトキーボード表示設定-----
    Private _AutoSoftKeyboard As String
    Public Property AutoSoftKeyBoard As String
        Get
            Return _AutoSoftKeyboard
        End Get
        Set(value As String)
            _AutoSoftKeyboard = value
            SetSoftKeyBoardOpen()
        End Set
    End Property
    ''' <summary>
    ''' Shared, so whichever MainWindow last set either property decides what IsSoftKeyboardOpen
    ''' reports.
    ''' </summary>
    Private Shared _IsSoftKeyBoardOpen As Boolean
    Private Sub SetSoftKeyBoardOpen()
        ' True only when the OS flag is set and AutoSoftKeyBoard is exactly "1"; both setters call
        ' this, so the two properties may be assigned in either order.
        _IsSoftKeyBoardOpen = If(_IsMachineOs8 = True AndAlso _AutoSoftKeyboard = "1", 1, 0)
    End Sub
    Public Shared ReadOnly Property IsSoftKeyboardOpen As Boolean
        Get
            Return _IsSoftKeyBoardOpen
        End Get
    End Property

#Region " コンストラクタ "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' この呼び出しは、おデザイナーで必要です。
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' 画面表示
    ''' </summary>
    ''' <param name="prmIsEdit">編集可能かどうか？</param>
    ''' <remarks></remarks>
    Public Sub Display(ByVal prmIsEdit As Boolean)
        Try
            '-----データベース接続-----
            DB = New Common.DBCommon
            DB.Connect()
            ' Hands the same open connection to BaseDao's shared property before the view model is
            ' created, so anything it constructs already sees it.
            Common.BaseDao.DB = DB

            '-----ViewModelクラス生成-----
            Dim viewModel As New TimezonePatternListViewModel
            viewModel.IsEdit = prmIsEdit
            '-----Viewクラス生成-----
            Dim view As New TimezonePatternListView(viewModel)
            view.GrdHome.DataContext = viewModel
            view.ShowDialog()

            '-----保存押下時に処理を行う-----
            If view.DialogResult = True Then
                PatternId = viewModel.PatternId
                ' Joins the eight zones with commas, for example
                ' "07:00,10:00,12:00,15:00,18:00,20:00,22:00,23:00"; eight empty zones give seven
                ' commas. On cancel, PatternId and ReturnValue keep their previous values.
                ReturnValue = viewModel.SaveTarget.Zone01
                ReturnValue = ReturnValue + "," + viewModel.SaveTarget.Zone02
                ReturnValue = ReturnValue + "," + viewModel.SaveTarget.Zone03
                ReturnValue = ReturnValue + "," + viewModel.SaveTarget.Zone04
                ReturnValue = ReturnValue + "," + viewModel.SaveTarget.Zone05
                ReturnValue = ReturnValue + "," + viewModel.SaveTarget.Zone06
                ReturnValue = ReturnValue + "," + viewModel.SaveTarget.Zone07
                ReturnValue = ReturnValue + "," + viewModel.SaveTarget.Zone08
            End If
            ' Runs after both save and cancel; an exception skips it and leaves the window open
            ' behind the error box.
            Me.Close()

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.SiteMaster, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.mSGB.ShowErrorMSGBox(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only for exceptions raised by PostMessage in a type named UnsafeNativeMethods,
    ''' marking them as not to be displayed; any other exception returns True.
    ''' </summary>
    Private Shared Function isDispErr(ByVal ex As Exception) As Boolean
        Dim typeName As String = ex.TargetSite.DeclaringType.Name
        Dim methodName As String = ex.TargetSite.Name

        If typeName = "UnsafeNativeMethods" AndAlso methodName = "PostMessage" Then
            Return False ' 表示抑制
        End If

        Return True ' 表示アリ
    End Function
End Class
