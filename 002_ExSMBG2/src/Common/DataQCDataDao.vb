Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' DATA_QC(POCT機器のQC測定データ)のテーブル作成
    ''' </summary>
    Public Class DataQCDataDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTbl()
            ' The key is serial number, day and time, so each meter has one QC result per moment.
            ' MEAS_VALUE is the only numeric column. The limits, flags, lot numbers and expiry
            ' dates are text, and MEAS_TIME allows eight characters.
            Dim sql As String = "CREATE TABLE DATA_QC ( " _
                & " SERIAL_NO TEXT(20)   " _
                & ",MEAS_DAY TEXT(8)  " _
                & ",MEAS_TIME TEXT(8)  " _
                & ",MEAS_VALUE LONG  " _
                & ",QC_PASS TEXT(5)  " _
                & ",CONT_MARK TEXT(1)   " _
                & ",DEL_MARK TEXT(1)  " _
                & ",TEMP_ERR_MARK TEXT(1)  " _
                & ",HL_FLG TEXT(1)  " _
                & ",SENSOR_LOTNO TEXT(25)  " _
                & ",REAGENT_LOTNO TEXT(25)  " _
                & ",MEAS_USERID TEXT(15)  " _
                & ",QC_MEAS_SEQ TEXT(8)  " _
                & ",REAGENT_TYPE TEXT(1)  " _
                & ",UPPER_LIMIT TEXT(5)  " _
                & ",LOWER_LIMIT TEXT(5)  " _
                & ",REGENT_EXPRY_DATE TEXT(8)  " _
                & ",SENSOR_EXPRY_DATE TEXT(8)  " _
                & ", CONSTRAINT PrimaryKey PRIMARY KEY (SERIAL_NO, MEAS_DAY,MEAS_TIME ) )"
            ' Fails if the table already exists.
            DB.ExecuteSQL(sql, False)
        End Sub
    End Class
End Namespace
