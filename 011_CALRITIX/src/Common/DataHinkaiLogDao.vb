' Archives and reads back the DATA_HINKAI_LOG rows for one order.
' SelectInsertfromDataHinkaibyOrderNo copies an order's current DATA_HINKAI rows into the log.
' LoadbyKey reads the log back for an order number and date, and ConvertDataTable turns each row
' into a Record. The result is held in Lists, which GetAll and GetRecord expose and SetRecord
' replaces. Every SQL call goes through _db, which only the DBCommon constructor sets.
Imports CALRITIX.Common.Structures

Namespace Common
    Public Class DataHinkaiLogDao
        Inherits BaseDao

        Const Table As String = "DATA_HINKAI_LOG"
        ''' <summary>
        ''' The connection used by every query here. It is Nothing after the parameterless
        ''' constructor, so the SQL methods need an instance built with a DBCommon.
        ''' </summary>
        Private _db As CALRITIX.Common.DBCommon = Nothing

#Region "Properties"

        ''' <summary>
        ''' Starts empty, so GetAll returns an empty list rather than Nothing until a load or
        ''' SetRecord replaces it.
        ''' </summary>
        Private Lists As New List(Of Record)

        ''' <summary>
        ''' 全て取得
        ''' </summary>
        ''' <returns></returns>
        Public Function GetAll() As List(Of Record)
            Return Lists
        End Function


#End Region

#Region "Contractor"
        Public Sub New()
            MyBase.New()
        End Sub

        Sub New(ByVal prmDB As CALRITIX.Common.DBCommon)
            MyBase.new()
            Me._db = prmDB
        End Sub
#End Region

#Region "Public Function"

        Public Sub SetRecord(prmHinkais As List(Of Record))

            ' Stores the caller's list object itself, so later changes the caller makes to it show
            ' through GetAll and GetRecord.
            Lists = prmHinkais

        End Sub

        Public Function GetRecord(idx As Integer) As Record

            ' The index is zero-based, and an index outside 0 to Count-1 makes List throw
            ' ArgumentOutOfRangeException.
            Return Lists(idx)

        End Function

        Public Function SelectInsertfromDataHinkaibyOrderNo(prmOrderNo As String) As Boolean

            Dim strSQL As String


            ' INSERT without a column list relies on DATA_HINKAI and DATA_HINKAI_LOG having the
            ' same columns in the same order, because SELECT * fills them by position. Rows are
            ' copied for the order number alone, whatever their ORDER_DATE.
            strSQL = "INSERT INTO DATA_HINKAI_LOG"

            strSQL = strSQL + " SELECT * FROM DATA_HINKAI "
            strSQL = strSQL + " WHERE ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"

            Return _db.ExecuteSQL(strSQL)

        End Function

        ''' <summary>
        ''' オーダー№をキーにロードする
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub LoadbyKey(prmOrderNo As String, prmOrderDate As String)
            Dim strSQL As String

            strSQL = "SELECT *  FROM DATA_HINKAI_LOG"
            strSQL = strSQL + " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
            strSQL = strSQL + " AND ORDER_DATE = '" & EscapeSql(prmOrderDate) & "'"

            ' Sorting by measurement day, then time, then SEQ puts Lists in measurement order, so
            ' GetRecord(0) is the first row in that order.
            strSQL = strSQL + " ORDER BY MEAS_DAY,MEAS_TIME,SEQ"

            ' Replaces Lists outright, and a query with no matching rows leaves it empty, not
            ' Nothing.
            Lists = ConvertDataTable(_db.GetDataTable(strSQL))

        End Sub

        Private Function ConvertDataTable(prmDt As DataTable) As List(Of Record)

            Dim retList As New List(Of Record)

            For i As Integer = 0 To prmDt.Rows.Count - 1

                With prmDt

                    Dim rec As New Record

                    rec.PatientId = Text.NullConvert(.Rows(i).Item("PATIENT_ID"))
                    rec.MeasDay = Text.NullConvert(.Rows(i).Item("MEAS_DAY"))
                    rec.MeasTime = Text.NullConvert(.Rows(i).Item("MEAS_TIME"))
                    rec.Seq = Text.NullConvert(.Rows(i).Item("SEQ"))
                    rec.Glucose = Text.NullConvert(.Rows(i).Item("GLUCOSE"))
                    rec.Meal = Text.NullConvert(.Rows(i).Item("MEAL"))
                    rec.Mark = Text.NullConvert(.Rows(i).Item("MARK"))
                    rec.SaveDay = Text.NullConvert(.Rows(i).Item("SAVE_DAY"))
                    rec.Save_Tz = Text.NullConvert(.Rows(i).Item("SAVE_TZ"))
                    rec.InputFlg = Text.NullConvertNothing(.Rows(i).Item("INPUT_FLG"))
                    rec.MeasSeq = Text.NullConvert(.Rows(i).Item("MEAS_SEQ"))
                    rec.SerialNo = Text.NullConvert(.Rows(i).Item("SERIAL_NO"))
                    rec.CauseFlg = Text.NullConvert(.Rows(i).Item("CAUSE_FLG"))
                    rec.DtRevisionTarget = Text.NullConvert(.Rows(i).Item("DT_REVISION_TARGET"))
                    rec.DtRevisionApply = Text.NullConvert(.Rows(i).Item("DT_REVISION_APPLY"))
                    rec.MealElapsedTime = Text.NullConvertNothing(.Rows(i).Item("MEAL_ELAPSED_TIME"))
                    rec.MeasTz = Text.NullConvert(.Rows(i).Item("MEAS_TZ"))
                    rec.HLFlg = Text.NullConvert(.Rows(i).Item("HL_FLG"))
                    rec.MeasUserId = Text.NullConvert(.Rows(i).Item("MEAS_USERID"))
                    rec.BcrUnitSerial = Text.NullConvert(.Rows(i).Item("BCRUNIT_SERIAL"))
                    rec.HostSendFlg = Text.NullConvert(.Rows(i).Item("HOSTSEND_FLG"))
                    rec.SensorLotNo = Text.NullConvert(.Rows(i).Item("SENSOR_LOTNO"))
                    rec.DeleteFlg = Text.NullConvertNothing(.Rows(i).Item("DELETE_FLG"))

                    ' SyncEnTDateTime, SyncKeyDateTime, CauseName and RegistDate are not read here
                    ' and stay Nothing. DeleteFlg is always assigned from DELETE_FLG above.
                    rec.OrderNo = Text.NullConvert(.Rows(i).Item("ORDER_NO"))
                    rec.OrderDate = Text.NullConvert(.Rows(i).Item("ORDER_DATE"))

                    retList.Add(rec)

                End With
            Next

            Return retList

        End Function

        ''' <summary>
        ''' A plain holder for one log row with public fields. Seq, Glucose and MealElapsedTime are
        ''' Integer, InputFlg uses InputFlgDiv, and the rest are strings.
        ''' </summary>
        Public Class Record

            Public PatientId As String
            Public MeasDay As String
            Public MeasTime As String
            Public Seq As Integer
            Public Glucose As Integer
            Public Meal As String
            Public Mark As String
            Public SaveDay As String
            Public Save_Tz As String
            Public InputFlg As Structures.InputFlgDiv
            Public MeasSeq As String
            Public SerialNo As String
            Public CauseFlg As String
            Public DtRevisionTarget As String
            Public DtRevisionApply As String
            Public MealElapsedTime As Integer
            Public MeasTz As String
            Public HLFlg As String
            Public MeasUserId As String
            Public BcrUnitSerial As String
            Public HostSendFlg As String
            Public SyncEnTDateTime As String
            Public SyncKeyDateTime As String
            ''' <summary>
            ''' This default applies only to Records built outside ConvertDataTable, which always
            ''' assigns this field from DELETE_FLG.
            ''' </summary>
            Public DeleteFlg As String = "0"
            Public CauseName As String
            Public SensorLotNo As String
            Public RegistDate As String
            Public OrderNo As String
            Public OrderDate As String
        End Class

#End Region


    End Class

End Namespace
