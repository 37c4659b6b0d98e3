' Holds one work meter setup record for binding and writes changes to it back to the database.
' Construction runs init, which opens one DBCommon connection, builds both DAOs on it, and then
' loads the first meter setup row and this machine's display mode row. update and delete each wrap
' a single DAO call in a transaction on that shared connection. update rethrows a failure after
' rolling back, while delete only rolls back. Dispose does not touch the connection.
Imports System.Windows
Imports MeterSetting.Common

Public Class MeterSettingModel

    Inherits ViewModel
    Implements IDisposable


    ''' <summary>
    ''' One connection is opened in init and shared by both DAOs and by every transaction this class
    ''' begins.
    ''' </summary>
    Private _db As DBCommon

    Private _wkMeterSetupDao As DataWorkMeterSetupDao
    Private _setDidlayDao As DataInfDisplayModeDao

    Private _record As DataWorkMeterSetupDao.WorkMeterSetup         'メーター設定情報
    Private disposedValue As Boolean


    ''' <summary>
    ''' Me.DataContext = New MeterSetting.MeterSettingModel
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Try

            init()

        Catch ex As Exception
            MessageBox.Show("New Error :" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Get/Set WorkMeterSetup
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Record() As DataWorkMeterSetupDao.WorkMeterSetup

        Get

            Return _record

        End Get
        Set(value As DataWorkMeterSetupDao.WorkMeterSetup)

            _record = value
            RaisePropertyChanged("Record")

        End Set
    End Property

    ''' <summary>
    ''' Get Display mode
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DisplayMode As DataInfDisplayModeDao.InfDisplayMode
        Get

            ' Read from the DAO on every get, with no change notification. It reflects whatever
            ' LoadbyTermId last loaded.
            Return _setDidlayDao.GetRecord

        End Get

    End Property

    ''' <summary>
    ''' init
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub init()
        Try

            _db = New DBCommon()

            _db.Connect()

            'GetInstance
            _setDidlayDao = New DataInfDisplayModeDao(_db)
            _wkMeterSetupDao = New DataWorkMeterSetupDao(_db)

            ' Must follow the DAO construction above, since LoadInfo calls both DAOs.
            LoadInfo()

        Catch ex As Exception
            MessageBox.Show("init Error" & ex.Message)

        End Try
    End Sub

    ''' <summary>
    '''  データ取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadInfo()
        Try

            _wkMeterSetupDao.Load()       'Get First Row
            Record = _wkMeterSetupDao.GetRecord()

            ' The display mode row is selected by this computer's machine name, so each terminal
            ' gets its own mode.
            _setDidlayDao.LoadbyTermId(Environment.MachineName)

        Catch ex As Exception
            MessageBox.Show("LoadInfo Error" & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Update
    ''' </summary>
    ''' <param name="workMeterSetup"></param>
    ''' <remarks></remarks>
    Public Sub update(workMeterSetup As DataWorkMeterSetupDao.WorkMeterSetup)

        _db.BeginTransaction()
        Try
            ' Assigns the field rather than Record, so no Record change notification is raised by
            ' an update.
            _record = workMeterSetup
            _wkMeterSetupDao.Update(_record)        'Update
            _db.CommitTransaction()

        Catch ex As Exception
            ' Rethrown after the rollback, so the caller can tell a failed update from a successful
            ' one.
            _db.RollbackTransaction()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Delete
    ''' </summary>
    ''' <param name="prmKey"></param>
    ''' <remarks></remarks>
    Public Sub delete(prmKey As String)

        _db.BeginTransaction()
        Try

            _wkMeterSetupDao.Delete(prmKey)
            _db.CommitTransaction()

        Catch ex As Exception
            ' Unlike update, the exception is not rethrown, so delete returns normally whether or
            ' not the row was removed.
            _db.RollbackTransaction()
        End Try

    End Sub

#Region " IDisposable Support "

    ' Dispose
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' Set whether disposing is true or false. Repeat calls leave it true and do nothing else.
        Me.disposedValue = True
    End Sub

    ' IDisposable
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
