Imports System.IO
Imports System.Reflection
Imports System.Text

''' <summary>
''' The action log every part writes to: one line per call (date, point id, class, level, message)
''' in ActionLog\&lt;program&gt;_yyyyMMdd.log beside the running program.
''' </summary>
Public Class LogWriter

    ''' <summary>Where in the program the entry was written.</summary>
    Public Enum OccuerdPointID
        DefaultID
        _001
        ActionLogEntry
        ADOERROR
        APPLICATION
        AccessToCategoryMaintenance
        ApplicationError
        BEFORE_MAIN_METHOD
        BUSINESSLOGIC
        Base
        Bl
        Button
        COMMONLOG
        ClassException
        Common
        ComponentStockDao_executeInitData
        DBOpen
        DB_CMD_Exec_Error
        DB_Connect_Error
        DEBUG01
        DEBUG_LOG
        Data
        DataBase
        DataConvertError
        Debug_Err
        Device
        Documentation
        E
        E004
        EDIT_ERROR
        ErrLogWEventLogEntryError
        Exception
        ExceptionError
        FILE_ERR
        FUNCTION_SMALL
        FileIO
        Form_ApplicationException
        Forms
        Global_CatchException
        ID1
        ID3
        Info_ButtonClick
        Info_FormLoad
        Initial
        Initialize
        KNOWN_ERROR
        Law
        Logic
        METHOD_EXCEPTION
        Method
        MethodCatchException
        Miscellaneous
        Mod1
        NotDefined
        OperationLog
        Other
        PG_FILE_PROCESS_ERR
        POCT_ACTION
        Place1
        Point1
        Program
        QC
        QUANTITATION
        RogFormFnc
        SMBG2Db
        ScreenMove
        ScreenOperation
        ShowErrMsgBox
        SiteMaster
        Success
        Sys
        Ten1
        UI
        UnExpectedError
        Unc03001
        Unexpected
        Valiable_Check_Occurerd
        Window
    End Enum

    ''' <summary>Kind of entry written by OutputLog.</summary>
    Public Enum OutputLogCategory
        Exception
    End Enum

    Private Shared ReadOnly _lock As New Object

    ''' <summary>Writes one line to today's action log.</summary>
    Public Shared Sub WriteActionLog(ByVal pointId As OccuerdPointID, ByVal className As String,
                                     ByVal level As EventLogEntryType, ByVal message As String)
        Write(String.Join(vbTab, New String() {Now.ToString("yyyy/MM/dd HH:mm:ss.fff"), pointId.ToString(), className, level.ToString(), message}))
    End Sub

    ''' <summary>Writes one line for a method of a class.</summary>
    Public Shared Sub OutputLog(ByVal className As String, ByVal methodName As String,
                                ByVal category As OutputLogCategory, ByVal message As String)
        Write(String.Join(vbTab, New String() {Now.ToString("yyyy/MM/dd HH:mm:ss.fff"), category.ToString(), className & "." & methodName, message}))
    End Sub

    ''' <summary>The file today's lines go to.</summary>
    Public Shared Function LogFilePath() As String
        Dim entry As Assembly = Assembly.GetEntryAssembly()
        Dim program As String = If(entry Is Nothing, "LogLib", entry.GetName().Name)
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ActionLog", program & "_" & Now.ToString("yyyyMMdd") & ".log")
    End Function

    Private Shared Sub Write(ByVal line As String)
        Try
            SyncLock _lock
                Dim file As String = LogFilePath()
                Directory.CreateDirectory(Path.GetDirectoryName(file))
                System.IO.File.AppendAllText(file, line & Environment.NewLine, Encoding.UTF8)
            End SyncLock
        Catch
            ' A log that can't be written must not stop the caller.
        End Try
    End Sub

End Class
