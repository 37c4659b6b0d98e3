' Builds one row of the error report from a single record. The constructor keeps a shared
' error-master DAO, and SetPrm fills the row's labels, looking up the error number and explanation
' through that DAO from ErrorId plus ErrorInfo. getcanvas then hands the filled canvas to a
' caller. SetPrm must follow construction, and getcanvas should come after SetPrm. The constructor
' and public methods log exceptions instead of rethrowing them.
Imports System.Windows.Controls
Imports System.Windows
Imports LogLib
Imports PrintMng.Common

''' <summary>
''' Interaction logic for R004Row.xaml
''' </summary>
Partial Public Class R004Row
    Private Const CLASS_NAME As String = "R004Row"
    Private mclsMstPoctErrorDao As MstPoctErrorDao

    ''' <summary>
    ''' セットパラメータ
    ''' </summary>
    ''' <param name="prmIdx"></param>
    ''' <param name="prmData"></param>
    ''' <remarks></remarks>
    Public Sub SetPrm(ByVal prmIdx As Integer, _
                      ByVal prmData As DataMeterRpt002Dao.DataMeterRpt002)
        ' A failure partway through leaves the labels set before it filled and the rest unchanged,
        ' because the exception is only logged.
        Try
            rowCanvas.Background = Media.Brushes.Transparent

            lblNo.Content = prmIdx
            ' ErrorDate is treated as a stamp with a two-digit year; e.g. "240315123045" becomes
            ' "20240315123045" and then "2024/03/15 12:30:45".
            lblErrorDate.Content = strFormDate("20" & prmData.ErrorDate)
            lblErrorNo.Content = mclsMstPoctErrorDao.strGetErrorNo2(prmData.ErrorId, prmData.ErrorInfo)
            lblErrorId.Content = prmData.ErrorId
            lblErrorExplanation.Content = mclsMstPoctErrorDao.strGetErrorExplanation2(prmData.ErrorId, prmData.ErrorInfo)
            lblErrorInfo.Content = prmData.ErrorInfo

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.NotDefined, _
                            CLASS_NAME, _
                            EventLogEntryType.Error, _
                            ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' 測定日時フォーマット
    ''' </summary>
    ''' <param name="strDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function strFormDate(ByVal strDate As String) As String
        Dim strRet As String

        ' Mid is 1-based and returns an empty piece past the string's end, so short input still
        ' yields all separators without throwing.
        strRet = Mid(strDate, 1, 4) & "/" & _
                    Mid(strDate, 5, 2) & "/" & _
                    Mid(strDate, 7, 2) & " " & _
                    Mid(strDate, 9, 2) & ":" & _
                    Mid(strDate, 11, 2) & ":" & _
                    Mid(strDate, 13, 2)


        Return strRet
    End Function

    ''' <summary>
    ''' Get Canvas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getcanvas() As Canvas
        Try
            ' Clearing Content detaches rowCanvas from this control, since a WPF element can have
            ' only one parent; without this, adding the canvas elsewhere would fail.
            Me.Content = Nothing
            Return Me.rowCanvas
        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.NotDefined, _
                                          CLASS_NAME, _
                                          EventLogEntryType.Error, _
                                          ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmMstPoctErrorDao As MstPoctErrorDao)
        Try
            InitializeComponent()
            ' If InitializeComponent throws, this field stays Nothing and the lookups in SetPrm
            ' then fail and are logged.
            mclsMstPoctErrorDao = prmMstPoctErrorDao
        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.NotDefined, _
                            CLASS_NAME, _
                            EventLogEntryType.Error, _
                            ex.Message)
        End Try
    End Sub
End Class
