Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports PrintMng.Common.Text
Imports PrintMng.Common.Com

Namespace Common

    '/// <summary>
    '/// INF_PATIENTを操作するクラス
    '/// </summary>
    '/// <remarks></remarks>
    Public Class DataPatientDao
        Inherits BaseDao


        ''' <summary>
        ''' メンバーを宣言
        ''' </summary>
        ''' <remarks></remarks>
        Private DataPatients As New List(Of DataPatient)

        ''' <summary>
        ''' Returns the list held by this object, not a copy. Changes the caller makes to it also
        ''' change what GetRecord and GetRecordCount see.
        ''' </summary>
        Public Function GetAll() As List(Of DataPatient)
            Return Me.DataPatients
        End Function

        ''' <summary>
        ''' Idx is converted with CInt. An index outside 0 to GetRecordCount() - 1 throws
        ''' ArgumentOutOfRangeException, and a value that cannot be converted to an integer throws
        ''' before the list is read.
        ''' </summary>
        Public Function GetRecord(ByVal Idx As Object) As DataPatient
            Return Me.DataPatients(CInt(Idx))
        End Function

        Public Function GetRecordCount() As Integer
            Return Me.DataPatients.Count
        End Function


        Public Class DataPatient
            Public PatientID As String
            Public PatientNm As String
            Public MailAddr As String
            Public FaxNo As String
            Public ReportFlg As String
            Public RegistDate As String
            Public NameKana As String
            Public NameKanji As String
            Public Seibetu As String
            Public Birthday As String
            Public PostNo As String
            Public Address As String
            Public TelNo As String
            Public RenrakuName As String
            Public RenrakuTel As String
            Public RenrakuKankei As String
            Public CardSerial As String
            Public DmType As String
            ''' <summary>
            ''' The range limits are plain integers, so a patient whose limits were never filled in
            ''' holds 0 for both.
            ''' </summary>
            Public NormalMax As Integer
            Public NormalMin As Integer
            Public StartTz As String
            Public RangeTz As String
            Public LastMeterDate As String
            Public LastMeterTime As String
            Public LastMeasStDate As String
            Public LastMeterCode As String
            Public TenkiKbn As String
            Public LastDownLoad As String
            Public MeterCode As String
            Public SaveDateTime As String
            Public MeterDataDisp As String
            Public SMtDataDisp As String
            Public NyugaiFlg As String
            Public LastMeasSeq As String
            Public NyuinDate As String
            Public TaiinDate As String
            Public ByotoCode As String
            Public RoomNo As String
            Public eSMBGID As String
            Public LastMeasDate As String
            Public ProtocolNo As String
            Public LastConfirmDateTime As String
            Public LastAccessDateTime As String
        End Class

        ''' <summary>
        ''' Returns the PATIENT_NM for the given ID. An unknown ID gives an empty string. A stored
        ''' null name is passed through NullConvertNothing instead of taking that path.
        ''' </summary>
        Public Function GetPatientName(ByVal prmPatientId As String) As String
            Dim sql As String = ""
            Dim patientName As String

            ' Single quotes in the ID are doubled so the value cannot end the SQL literal early.
            sql = "SELECT PATIENT_NM FROM INF_PATIENT WHERE PATIENT_ID='" & Replace(prmPatientId, "'", "''") & "'"

            Dim dt As DataTable = My.Application.DB.GetDataTable(sql)
            If dt.Rows.Count > 0 Then
                patientName = CStr(NullConvertNothing(dt.Rows(0).Item("PATIENT_NM")))

                Return patientName
            End If
            Return ""
        End Function

    End Class

End Namespace
