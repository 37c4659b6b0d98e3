' Loads every stored time-zone pattern into an observable list for binding, seeding the table with
' a default record when it is empty. One DAO held in a field is reloaded on each LoadList call and
' read by index. Its records are copied into TimezonePatternResult rows whose eight zone values
' pass through GetFormatTime. Inheriting ViewModel gives the list property change notification.
Imports System.Collections.ObjectModel
Imports TimezonePatternRegist.Common
Imports TimezonePatternRegist.Common.Text

Public Class TimezonePatternListModel
    Inherits ViewModel

#Region " フィールド "
    ''' <summary>
    ''' Kept for the model's lifetime; GetDataCount and GetRecord read whatever its most recent Load
    ''' fetched.
    ''' </summary>
    Private _InfTimezonePatternDao As New Common.InfTimezonePatternDao
#End Region

#Region " コンストラクタ "

    Public Sub New()
        ' Created first because LoadList clears and refills this collection rather than creating a
        ' new one.
        TimezonePatternList = New ObservableCollection(Of TimezonePatternResult)
        _InfTimezonePatternDao.Load()
        ' An empty table gets a default record inserted through a separate DAO, disposed by Using;
        ' the following LoadList calls Load again, so it can pick that record up.
        If _InfTimezonePatternDao.GetDataCount = 0 Then
            Using InfTimezonePatternDao As New Common.InfTimezonePatternDao
                InfTimezonePatternDao.InsertDefaultRecord()
            End Using
        End If
        LoadList()
    End Sub

#End Region

#Region " プロパティ "

    Private _TimezonePatternList As ObservableCollection(Of TimezonePatternResult)
    Public Property TimezonePatternList As ObservableCollection(Of TimezonePatternResult)
        Get
            Return Me._TimezonePatternList
        End Get
        Set(value As ObservableCollection(Of TimezonePatternResult))
            ' Only replacing the whole collection raises this notification; LoadList changes it in
            ' place and relies on the collection's own change events.
            Me._TimezonePatternList = value
            Me.RaisePropertyChanged("TimezonePatternList")
        End Set
    End Property

#End Region


    Public Sub LoadList()
        _InfTimezonePatternDao.Load()
        ' Clearing in place keeps the same instance bound to the view; with zero records the loop
        ' below runs no times and the list stays empty.
        TimezonePatternList.Clear()
        For i As Integer = 0 To _InfTimezonePatternDao.GetDataCount - 1
            Dim tmpRecord As Common.InfTimezonePatternDao.Record = _InfTimezonePatternDao.GetRecord(i)
            Dim tmpTimezonePatternResult = New TimezonePatternResult()
            tmpTimezonePatternResult.PatternId = tmpRecord.PatternId
            tmpTimezonePatternResult.PatternName = tmpRecord.PatternName
            ' Each row stores GetFormatTime's output for a zone, not the raw record value.
            tmpTimezonePatternResult.Zone01 = GetFormatTime(tmpRecord.Zone01)
            tmpTimezonePatternResult.Zone02 = GetFormatTime(tmpRecord.Zone02)
            tmpTimezonePatternResult.Zone03 = GetFormatTime(tmpRecord.Zone03)
            tmpTimezonePatternResult.Zone04 = GetFormatTime(tmpRecord.Zone04)
            tmpTimezonePatternResult.Zone05 = GetFormatTime(tmpRecord.Zone05)
            tmpTimezonePatternResult.Zone06 = GetFormatTime(tmpRecord.Zone06)
            tmpTimezonePatternResult.Zone07 = GetFormatTime(tmpRecord.Zone07)
            tmpTimezonePatternResult.Zone08 = GetFormatTime(tmpRecord.Zone08)
            TimezonePatternList.Add(tmpTimezonePatternResult)
        Next
    End Sub


    ''' <summary>
    ''' One display row per record, made of plain auto-properties with no change notification, so
    ''' edits to a row after it is added are not announced to the view.
    ''' </summary>
    Public Class TimezonePatternResult
        ''' <summary>
        ''' パターンID
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PatternId As String
        ''' <summary>
        ''' パターン名
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PatternName As String
        ''' <summary>
        ''' ZONE-01
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Zone01 As String
        ''' <summary>
        ''' ZONE-02
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Zone02 As String
        ''' <summary>
        ''' ZONE-03
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Zone03 As String
        ''' <summary>
        ''' ZONE-04
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Zone04 As String
        ''' <summary>
        ''' ZONE-05
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Zone05 As String
        ''' <summary>
        ''' ZONE-06
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Zone06 As String
        ''' <summary>
        ''' ZONE-07
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Zone07 As String
        ''' <summary>
        ''' ZONE-08
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Zone08 As String

    End Class

End Class
