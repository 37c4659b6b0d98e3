Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports PrintMng.Common.Text
Imports PrintMng.Common.Com

Namespace Common

    '/// <summary>
    '/// DATA_HINKAIを操作するクラス
    '/// </summary>
    '/// <remarks></remarks>
    Public Class DataHinkaiDao
        Inherits BaseDao


        ''' <summary>
        ''' メンバーを宣言
        ''' </summary>
        ''' <remarks></remarks>
        Private DataHinkais As New List(Of DataHinkai)

        Public Class DataHinkai
            Public PatientId As String
            Public MeasDay As String
            Public MeasTime As String
            Public Seq As Integer
            Public Glucose As Integer
            Public Meal As String
            Public Mark As String
            Public SaveDay As String
            Public Save_Tz As String
            Public InputFlg As PrintMng.Structures.InputFlgDiv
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
            Public DeleteFlg As String = "0"
            Public CauseName As String
            Public SensorLotNo As String
            Public RegistDate As String
            Public OrderNo As String
            Public OrderDate As String
        End Class

        ''' <summary>
        ''' Counts readings from one meter serial whose MEAS_DAY joined to MEAS_TIME lies between
        ''' StartDate and EndDate, both ends included. The comparison is on text, so both bounds
        ''' must use the same fixed-width layout as the stored day followed by the time, or they
        ''' will sort in the wrong order.
        ''' </summary>
        Public Function GetDataCountbyDate(ByVal prmSerialNo As String, ByVal StartDate As String, ByVal EndDate As String) As Integer
            Dim sql As String = ""
            sql = " SELECT COUNT(BCRUNIT_SERIAL) FROM DATA_HINKAI "
            ' Single quotes are doubled so that the value stays inside the SQL string literal.
            sql &= " WHERE BCRUNIT_SERIAL ='" & Replace(prmSerialNo, "'", "''") & "' "
            sql &= " AND (MEAS_DAY + MEAS_TIME >='" & Replace(StartDate, "'", "''") & "') "
            sql &= " AND (MEAS_DAY + MEAS_TIME <='" & Replace(EndDate, "'", "''") & "') "

            Dim dt As DataTable = My.Application.DB.GetDataTable(sql)
            ' When no row comes back, or the count is null, the result is 0.
            If dt.Rows.Count > 0 Then
                Return CInt(NullConvertZero(dt.Rows(0)(0)))
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Returns the order number of the reading that matches all six keys. The glucose value
        ''' goes into the SQL as an unquoted number, so any value that IsNumeric rejects returns an
        ''' empty string and no query is run.
        ''' </summary>
        Public Function GetOrderNo(ByVal prmPatientId As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGluose As String, ByVal prmSerialNo As String) As String
            If Not IsNumeric(prmGluose) Then
                Return String.Empty
            End If
            Dim sql As String = "SELECT ORDER_NO FROM DATA_HINKAI "
            sql &= " WHERE PATIENT_ID = '" & Replace(prmPatientId, "'", "''") & "'"
            sql &= " AND MEAS_DAY = '" & Replace(prmMeasDay, "'", "''") & "'"
            sql &= " AND MEAS_TIME = '" & Replace(prmMeasTime, "'", "''") & "'"
            sql &= " AND MEAS_SEQ = '" & Replace(prmMeasSeq, "'", "''") & "'"
            sql &= " AND GLUCOSE = " & prmGluose & ""
            sql &= " AND SERIAL_NO = '" & Replace(prmSerialNo, "'", "''") & "'"

            Dim dt As DataTable = My.Application.DB.GetDataTable(sql)
            ' When several rows match, the first one is used. An empty string means no matching
            ' reading was found.
            If dt.Rows.Count > 0 Then
                Return CStr(NullConvert(dt.Rows(0).Item("ORDER_NO")))
            Else
                Return String.Empty
            End If
        End Function

    End Class
End Namespace
