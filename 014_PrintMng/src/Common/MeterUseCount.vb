Namespace Common
''' <summary>
''' R005 (meter usage): the error and measurement counts of one meter, for the report header's
''' totals (R005Report) and each row (R005Row). ERROR_DATE and MEAS_DAY + MEAS_TIME are 12-digit
''' yyyyMMddHHmm texts, so the bounds use that form.
''' </summary>
Public Module MeterUseCount

    ''' <summary>
    ''' 異常数の取得: errors the meter logged in the past month (one month ago up to now).
    ''' </summary>
    Public Sub GetErrorDataCount(ByVal prmInfPoctErrorLogDao As InfPoctErrorLogDao, ByVal prmSerialNo As String, ByRef prmErrorCount As Integer)
        prmErrorCount = prmInfPoctErrorLogDao.GetErrorCountbyDate(prmSerialNo, Now.AddMonths(-1).ToString("yyyyMMddHHmm"), Now.ToString("yyyyMMddHHmm"))
    End Sub

    ''' <summary>
    ''' 取込数の取得: A the past month (one month ago up to now); B to F this month and each of the
    ''' four months before it, first day to last (the header's month titles, newest first).
    ''' </summary>
    Public Sub GetDataCount(ByVal prmDataHinkaiDao As DataHinkaiDao, ByVal prmSerialNo As String,
                            ByRef prmCountA As Integer, ByRef prmCountB As Integer, ByRef prmCountC As Integer,
                            ByRef prmCountD As Integer, ByRef prmCountE As Integer, ByRef prmCountF As Integer)
        prmCountA = prmDataHinkaiDao.GetDataCountbyDate(prmSerialNo, Now.AddMonths(-1).ToString("yyyyMMddHHmm"), Now.ToString("yyyyMMddHHmm"))
        prmCountB = GetMonthCount(prmDataHinkaiDao, prmSerialNo, 0)
        prmCountC = GetMonthCount(prmDataHinkaiDao, prmSerialNo, 1)
        prmCountD = GetMonthCount(prmDataHinkaiDao, prmSerialNo, 2)
        prmCountE = GetMonthCount(prmDataHinkaiDao, prmSerialNo, 3)
        prmCountF = GetMonthCount(prmDataHinkaiDao, prmSerialNo, 4)
    End Sub

    ''' <summary>
    ''' 月間の取込数 (prmMonthsBack: 0 this month, 1 last month …)
    ''' </summary>
    Private Function GetMonthCount(ByVal prmDataHinkaiDao As DataHinkaiDao, ByVal prmSerialNo As String, ByVal prmMonthsBack As Integer) As Integer
        Dim firstDay As Date = New Date(Now.Year, Now.Month, 1).AddMonths(-prmMonthsBack)
        Return prmDataHinkaiDao.GetDataCountbyDate(prmSerialNo, firstDay.ToString("yyyyMMdd") & "0000", firstDay.AddMonths(1).AddDays(-1).ToString("yyyyMMdd") & "2359")
    End Function

End Module
End Namespace
