' Holds one report number and its byte size. SVHID.SetReportSize creates these objects, and
' GetReportSize scans them by number, returning the first match's size or -1.
Option Strict On
Option Explicit On
''' <summary>
''' Class Variable Declaration
''' </summary>
''' <remarks>
''' レポートクラス
''' </remarks>
Public Class SVHIDReport

    '=================================================================================
    ' Module Constant
    ' (not include a parameter constant)
    '=================================================================================

#Region "Module Constant"
    Const SOURCE_NAME As String = "SVHIDReport.vb"             'ソース名

#End Region

    '=================================================================================
    ' Module Variable Declaration
    '=================================================================================

#Region "Module Variable Declaration"
    ''' <summary>
    ''' Matched against the number given to SVHID.GetReportSize; SetReportSize adds entries without
    ''' checking for duplicates, so the first one added wins.
    ''' </summary>
    Private mReportNo As Integer                        'レポート番号
    ''' <summary>
    ''' Kept as a String although the property is Integer; the property converts the value on each
    ''' get and set.
    ''' </summary>
    Private mReportSize As String                       'レポートサイズ
#End Region

    '=================================================================================
    ' Property Description
    '=================================================================================

#Region "Property Description"

    '---------------------------------------------------------------------------------
    ' Property Name : ReportNo
    ' Function      : レポート番号
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------

    Public Property ReportNo() As Integer
        Get
            ReportNo = mReportNo
        End Get
        Set(ByVal ReportNoVal As Integer)
            mReportNo = ReportNoVal
        End Set
    End Property

    '---------------------------------------------------------------------------------
    ' Property Name : ReportSize
    ' Function      : レポートサイズ
    '---------------------------------------------------------------------------------
    ' Create        : 
    ' Change        : 
    '---------------------------------------------------------------------------------

    Public Property ReportSize() As Integer
        Get
            ' Converts the stored text back to Integer. SVHID uses the result as the count of data
            ' bytes after the report-number byte, so a size of 8 gives a 9-byte buffer.
            ReportSize = CType(mReportSize, Integer)
        End Get
        Set(ByVal nReportSize As Integer)
            ' Stored as its decimal text, so 64 becomes "64", which the getter parses back.
            mReportSize = CType(nReportSize, String)
        End Set
    End Property

#End Region


End Class
