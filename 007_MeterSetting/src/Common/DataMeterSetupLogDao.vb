' Creates the meter setup log table INF_METER_SETUP_LOG and defines MeterSetupLog, a row type with
' a serial number, set ID and registration date. The caller passes in the database connection when
' it builds the DAO. CreateTable then runs its table definition through that shared DB field
' inherited from BaseDao.
Namespace Common
    Public Class DataMeterSetupLogDao : Inherits BaseDao

        '** メンバー変数宣言
        Private _SetupLogList As List(Of DataMeterSetupLogDao.MeterSetupLog)

        ''' <summary>コンストラクタ</summary>
        ''' <param name="prmDB">DBクラス</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal prmDB As Object)

            ' The parameter is typed Object but must hold a DBCommon, because DirectCast throws
            ' InvalidCastException for any other type.
            DB = DirectCast(prmDB, DBCommon) '引数のDBを復元

        End Sub
#Region "*** メソッド定義 ***"

        ''' <summary>測定器設定履歴テーブル作成</summary>
        ''' <remarks>測定器設定履歴テーブルを作成する</remarks>
        Public Sub CreateTable()

            ' SERIAL_NO is the primary key, so the table keeps at most one row per serial number
            ' of up to 15 characters; REGIST_DATE is stored as 14 characters of text.
            Dim iSql As String = "CREATE TABLE INF_METER_SETUP_LOG " & _
                                 "(   SERIAL_NO   TEXT(15)   " & _
                                 ",SET_ID      TEXT(1)   " & _
                                 ",REGIST_DATE TEXT(14)  " & _
                                 ",CONSTRAINT PrimaryKey PRIMARY KEY (SERIAL_NO) )"

            ' Runs on the caller's connection, so a second call tries to create a table that
            ' already exists.
            DB.ExecuteSQL(iSql)

        End Sub


#End Region

#Region "*** クラス定義 ***"


        ''' <summary>
        ''' Plain holder for the three columns of INF_METER_SETUP_LOG, with no database access of
        ''' its own.
        ''' </summary>
        Public Class MeterSetupLog

#Region "*** Variables ***"
            Private _SerialNo As String
            Private _SetId As String
            Private _RegistDate As Integer
#End Region

#Region "*** Properties ***"

            Property SerialNo() As String
                Get
                    Return Me._SerialNo
                End Get
                Set(ByVal value As String)
                    Me._SerialNo = value
                End Set
            End Property
            Property SetId() As String
                Get
                    Return Me._SetId
                End Get
                Set(ByVal value As String)
                    Me._SetId = value
                End Set
            End Property
            Property RegistDate() As Integer
                Get
                    Return Me._RegistDate
                End Get
                Set(ByVal value As Integer)
                    Me._RegistDate = value
                End Set
            End Property
#End Region
        End Class

#End Region


    End Class
End Namespace
