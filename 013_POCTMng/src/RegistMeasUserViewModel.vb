Imports POCTMng.Common

''' <summary>
''' 測定者簡易登録ダイアログ（RegistMeasUserView）のViewModel
''' </summary>
''' <remarks>
''' The caller sets MeasUserId (may be empty) and reads MeasUserId / MeasUserName after a True dialog result.
''' DataSave checks the entry (ID required, half-width alphanumeric, at most 15, not yet in INF_MEAS_USER;
''' name required, at most 50) and registers the measurer in INF_MEAS_USER; a refusal leaves its
''' POCTMessage.xml key in ErrKey (and its inserts in ErrArgs) for the view to show.
''' </remarks>
Public Class RegistMeasUserViewModel
    Inherits ViewModel

    Private _MeasUserId As String = String.Empty
    Private _MeasUserName As String = String.Empty
    Private _MeasUserKana As String = String.Empty

    ''' <summary>拒否したメッセージのキー</summary>
    Public Property ErrKey As String = String.Empty
    ''' <summary>拒否したメッセージの差し込み（項目名、桁数）</summary>
    Public Property ErrArgs As String() = New String() {}

    Public Property MeasUserId As String
        Get
            Return _MeasUserId
        End Get
        Set(value As String)
            _MeasUserId = value
            RaisePropertyChanged("MeasUserId")
        End Set
    End Property

    Public Property MeasUserName As String
        Get
            Return _MeasUserName
        End Get
        Set(value As String)
            _MeasUserName = value
            RaisePropertyChanged("MeasUserName")
        End Set
    End Property

    Public Property MeasUserKana As String
        Get
            Return _MeasUserKana
        End Get
        Set(value As String)
            _MeasUserKana = value
            RaisePropertyChanged("MeasUserKana")
        End Set
    End Property

    ''' <summary>
    ''' 入力チェックと登録
    ''' </summary>
    ''' <returns>登録できたか</returns>
    Public Function DataSave() As Boolean
        Dim com As New POCTCommon
        Dim userId As String = com.getConvMeasIdDigit(Trim(_MeasUserId))
        Dim userName As String = Trim(_MeasUserName)

        ErrKey = String.Empty
        ErrArgs = New String() {}
        If userId = String.Empty Then
            Return Refuse("E001", "HCP ID")
        End If
        If Not System.Text.RegularExpressions.Regex.IsMatch(userId, "^[0-9A-Za-z]+$") Then
            Return Refuse("E037", "HCP ID")
        End If
        If userId.Length > POCTCommon.USER_ID_MAX_LEN Then
            Return Refuse("E036", "HCP ID", CStr(POCTCommon.USER_ID_MAX_LEN))
        End If
        If userName = String.Empty Then
            Return Refuse("E001", "HCP name")
        End If
        If userName.Length > POCTCommon.USER_NAME_MAX_LEN Then
            Return Refuse("E036", "HCP name", CStr(POCTCommon.USER_NAME_MAX_LEN))
        End If

        Using dao As New DataInfMeasUserDao
            If dao.IsExistsMeasUserNameby(userId) Then
                Return Refuse("E007", "HCP ID")
            End If
            If Not dao.RegistMeasUserEasy(userId, userName, Trim(_MeasUserKana), String.Empty) Then
                Return Refuse("E021", "HCP")
            End If
        End Using

        MeasUserId = userId
        MeasUserName = userName
        Return True
    End Function

    Private Function Refuse(ByVal prmKey As String, ByVal ParamArray prmArgs() As String) As Boolean
        ErrKey = prmKey
        ErrArgs = prmArgs
        Return False
    End Function

End Class
