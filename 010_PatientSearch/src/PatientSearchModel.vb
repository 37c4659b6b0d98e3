Imports System.Collections.ObjectModel

''' <summary>
''' 患者検索データモデルクラス：患者ID・患者名の一部で INF_PATIENT を検索し、選択された患者を返す
''' </summary>
''' <remarks></remarks>
Public Class PatientSearchModel
    Inherits ViewModel

    ''メッセージ格納領域
    Private Messager As New KeyMessage
    ''' <summary>
    ''' The connection is supplied by the caller; this class only queries through it and never opens
    ''' or closes it.
    ''' </summary>
    Private _DB As Common.DBCommon

    ''' <summary>
    ''' 検索に使うDB（接続済み）を受け取る
    ''' </summary>
    Public Sub New(ByVal prmDB As Common.DBCommon)
        _DB = prmDB
        ' This is the only place the list is created; Search clears and refills this same instance
        ' instead of replacing it.
        PatientList = New ObservableCollection(Of PatientSearchResult)
        SearchPatientId = String.Empty
        SearchPatientName = String.Empty
        PatientId = String.Empty
        PatientName = String.Empty
    End Sub

#Region " プロパティ "
    ''' <summary>
    ''' 検索条件：患者ID（一部）
    ''' </summary>
    Private _SearchPatientId As String
    Public Property SearchPatientId() As String
        Get
            Return _SearchPatientId
        End Get
        Set(ByVal value As String)
            _SearchPatientId = value
            ' Raising the change lets anything bound to this property see values set from code,
            ' such as the ID preset by Display.
            RaisePropertyChanged("SearchPatientId")
        End Set
    End Property
    ''' <summary>
    ''' 検索条件：患者名（一部）
    ''' </summary>
    Private _SearchPatientName As String
    Public Property SearchPatientName() As String
        Get
            Return _SearchPatientName
        End Get
        Set(ByVal value As String)
            _SearchPatientName = value
            RaisePropertyChanged("SearchPatientName")
        End Set
    End Property
    ''' <summary>
    ''' 検索結果一覧
    ''' </summary>
    Private _PatientList As ObservableCollection(Of PatientSearchResult)
    Public Property PatientList() As ObservableCollection(Of PatientSearchResult)
        Get
            Return _PatientList
        End Get
        Set(ByVal value As ObservableCollection(Of PatientSearchResult))
            _PatientList = value
            RaisePropertyChanged("PatientList")
        End Set
    End Property
    ''' <summary>
    ''' 一覧で選択中の患者
    ''' </summary>
    Private _SelectedPatient As PatientSearchResult
    Public Property SelectedPatient() As PatientSearchResult
        Get
            Return _SelectedPatient
        End Get
        Set(ByVal value As PatientSearchResult)
            _SelectedPatient = value
            RaisePropertyChanged("SelectedPatient")
        End Set
    End Property
    ''' <summary>
    ''' 決定された患者ID
    ''' </summary>
    Public Property PatientId As String
    ''' <summary>
    ''' 決定された患者名
    ''' </summary>
    Public Property PatientName As String
#End Region

    ''' <summary>
    ''' 患者検索：入力された患者ID・患者名を含む患者を一覧に読み込む（両方空なら全患者）
    ''' </summary>
    Public Sub Search()
        ' 再検索で行が重ならないよう先にクリアする
        PatientList.Clear()
        ' Clearing the selection keeps a row from the previous result from being confirmed after
        ' the list is refilled.
        SelectedPatient = Nothing

        Dim sql As String = "SELECT PATIENT_ID, PATIENT_NM FROM INF_PATIENT"
        Dim wkWhere As String = String.Empty
        Dim prms As New List(Of Object)
        If Trim(_SearchPatientId) <> String.Empty Then
            wkWhere &= " PATIENT_ID LIKE ?"
            ' An ID input of " 12 " is trimmed and bound as "%12%", a substring match passed as a
            ' parameter rather than joined into the SQL text.
            prms.Add("%" & Trim(_SearchPatientId) & "%")
        End If
        If Trim(_SearchPatientName) <> String.Empty Then
            ' 両方入力時は両方を満たす患者
            If wkWhere <> String.Empty Then
                ' With both inputs set, the text becomes " PATIENT_ID LIKE ? AND  PATIENT_NM LIKE
                ' ?"; the parameters were added in the same order as their ? marks, which
                ' positional binding needs.
                wkWhere &= " AND "
            End If
            wkWhere &= " PATIENT_NM LIKE ?"
            ' A name input of "山" is bound as "%山%".
            prms.Add("%" & Trim(_SearchPatientName) & "%")
        End If
        ' With both inputs blank no WHERE is added and every patient is listed in ID order.
        If wkWhere <> String.Empty Then
            sql &= " WHERE " & wkWhere
        End If
        sql &= " ORDER BY PATIENT_ID"

        ' The parameter array is empty when no filter is set.
        Dim dt As DataTable = _DB.GetDataTable(sql, prms.ToArray)
        For Each dr As DataRow In dt.Rows
            Dim rec As New PatientSearchResult
            rec.PatientId = Common.Text.NullConvert(dr.Item("PATIENT_ID")).ToString
            rec.PatientName = Common.Text.NullConvert(dr.Item("PATIENT_NM")).ToString
            PatientList.Add(rec)
        Next
    End Sub

    ''' <summary>
    ''' 決定ボタン押下：選択された患者を返す
    ''' </summary>
    ''' <returns>True:選択あり / False:未選択</returns>
    Public Function IsDataSave() As Boolean
        ' With no selection, message E020 is shown, False is returned, and PatientId and
        ' PatientName keep their previous values.
        If _SelectedPatient Is Nothing Then
            Messager.Show("E020", "Data")
            Return False
        End If
        ' The result is copied at confirm time, so later selection changes do not alter what the
        ' caller reads.
        PatientId = _SelectedPatient.PatientId
        PatientName = _SelectedPatient.PatientName
        Return True
    End Function

    ''' <summary>
    ''' 一覧の1行：患者IDと患者名
    ''' </summary>
    Public Class PatientSearchResult
        ''' <summary>
        ''' 患者ID
        ''' </summary>
        Public Property PatientId As String
        ''' <summary>
        ''' 患者名
        ''' </summary>
        Public Property PatientName As String
    End Class

End Class
