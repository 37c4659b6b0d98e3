' Normalizes patient and measurement IDs to a fixed width, with separate settings for the write
' and read directions, which gives four independent conversions that follow one pattern. setprm
' must run first. It turns each conversion on when its use value is "1" and stores its digit
' count. Until then every flag is False, so each Convert function returns its input unchanged.
' When a conversion is on, its function zero-pads a shorter ID on the left or keeps only the
' rightmost characters of a longer one.
Option Explicit On

Imports CALRITIX.Common


Public Class IDConvertr
    '------------------------------------------------------------------------------
    '機能：ハス衬クラス
    '引数：なし
    '戻値：なし
    '備考：
    '------------------------------------------------------------------------------


#Region "vcf[^錾"


    ''' <summary>
    ''' True when written patient IDs are to be fixed to PatientIDWriteDegit characters; each flag
    ''' and count pair below works the same way for its own ID kind and direction.
    ''' </summary>
    Private _IsPatientIdWriteConv As Boolean                    ' 【書式】
    Private PatientIDWriteDegit As Integer                      ' ± ±±±±±±±±±±±±±±
    Private _IsPatientIdReadConv As Boolean
    Private PatientIDReadDegit As Integer

    Private _IsMeasIdWriteConv As Boolean                    ' 【書式】
    Private _IsMeasIdReadConv As Boolean
    Private MeasIDWriteDegit As Integer                      ' ± ±±±±±±±±±±±±±±
    Private MeasIDReadDegit As Integer

    '------------------------------------------------------------------------------
#End Region


#Region "write"


    ''' <summary>
    ''' Read-only views of the four flags; only setprm changes them, so a caller can check whether a
    ''' Convert function will alter its input.
    ''' </summary>
    Public ReadOnly Property IsPatientIdWriteConv() As Boolean
        Get
            IsPatientIdWriteConv = _IsPatientIdWriteConv
        End Get

    End Property

    Public ReadOnly Property IsPatientIdReadConv() As Boolean
        Get
            IsPatientIdReadConv = _IsPatientIdReadConv
        End Get

    End Property

    Public ReadOnly Property IsMeasIdWriteConv() As Boolean
        Get
            IsMeasIdWriteConv = _IsMeasIdWriteConv
        End Get

    End Property

    Public ReadOnly Property IsMeasIdReadConv() As Boolean
        Get
            IsMeasIdReadConv = _IsMeasIdReadConv
        End Get

    End Property

    '------------------------------------------------------------------------------
    '機能：ケース番号初期化
    '引数：なし
    '戻値：なし
    '備考：
    '------------------------------------------------------------------------------
    Public Sub setprm(ByVal prmPatientWriteUse As Object, _
                      ByVal prmPatientWriteDegit As Object, _
                      ByVal prmPatientReadUse As Object, _
                      ByVal prmPatientReadDegit As Object, _
                      ByVal prmWriteMeasUse As Object, _
                      ByVal prmMeasWriteDegit As Object, _
                      ByVal prmReadMeasUser As Object, _
                      ByVal prmMeasReadDegit As Object)



        ' Each argument may arrive as DBNull, as from a database row. DBNull is replaced with "",
        ' so the "1" test below gives False for it. Example: ("1", "8", DBNull, ...) turns patient
        ' write conversion on with width 8 and leaves patient read conversion off.
        Try

            If IsDBNull(prmPatientWriteUse) Then
                prmPatientWriteUse = ""
            End If
            If IsDBNull(prmPatientWriteDegit) Then
                prmPatientWriteDegit = ""
            End If
            If IsDBNull(prmPatientReadUse) Then
                prmPatientReadUse = ""
            End If
            If IsDBNull(prmPatientReadDegit) Then
                prmPatientReadDegit = ""
            End If
            If IsDBNull(prmWriteMeasUse) Then
                prmWriteMeasUse = ""
            End If
            If IsDBNull(prmMeasWriteDegit) Then
                prmMeasWriteDegit = ""
            End If
            If IsDBNull(prmReadMeasUser) Then
                prmReadMeasUser = ""
            End If
            If IsDBNull(prmMeasReadDegit) Then
                prmMeasReadDegit = ""
            End If

            ' 検体ID書式 検体ID桁数のセット
            _IsPatientIdWriteConv = prmPatientWriteUse = "1"
            ' Each flag is True only when its use argument equals "1"; "0", "" or any other value
            ' leaves that direction off.
            _IsMeasIdWriteConv = prmWriteMeasUse = "1"
            _IsPatientIdReadConv = prmPatientReadUse = "1"
            _IsMeasIdReadConv = prmReadMeasUser = "1"

            ' Digit counts are parsed only for the enabled directions, so a disabled direction
            ' keeps whatever count it had before. The flags are already assigned when parsing
            ' starts. A parse failure, such as "" for an enabled direction, shows an error box,
            ' turns off each direction whose digit count is not a number, and is not rethrown.
            If IsPatientIdWriteConv = True Then
                ' Example: "8" sets width 8. "", "abc" or "99999999999", which is past the Int32
                ' range, throws, so the directions after this one are not parsed here.
                PatientIDWriteDegit = Int32.Parse(prmPatientWriteDegit)
            End If
            If _IsPatientIdReadConv = True Then
                PatientIDReadDegit = Int32.Parse(prmPatientReadDegit)
            End If
            If _IsMeasIdWriteConv = True Then
                MeasIDWriteDegit = Int32.Parse(prmMeasWriteDegit)
            End If
            If _IsMeasIdReadConv = True Then
                MeasIDReadDegit = Int32.Parse(prmMeasReadDegit)
            End If

        Catch oExcept As Exception

            MessageBox.Show(" Unable to obtain ID conversion argument." + oExcept.Message, "CALRITIX", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' AndAlso short-circuits, so TryParse runs only for directions that are still on. On
            ' success TryParse stores the count, which fills in directions skipped when the
            ' exception jumped here; on failure it stores 0. Example: patient write "8" and
            ' patient read "x". Parse fails at the read count, the read flag becomes False, and
            ' both measurement counts are parsed here instead.
            _IsPatientIdWriteConv = _IsPatientIdWriteConv AndAlso Int32.TryParse(prmPatientWriteDegit, PatientIDWriteDegit)
            _IsPatientIdReadConv = _IsPatientIdReadConv AndAlso Int32.TryParse(prmPatientReadDegit, PatientIDReadDegit)
            _IsMeasIdWriteConv = _IsMeasIdWriteConv AndAlso Int32.TryParse(prmMeasWriteDegit, MeasIDWriteDegit)
            _IsMeasIdReadConv = _IsMeasIdReadConv AndAlso Int32.TryParse(prmMeasReadDegit, MeasIDReadDegit)

        End Try


    End Sub


    ''' <summary>
    ''' Example with width 8: "12345" becomes "00012345", "1234567890" becomes "34567890", and an
    ''' 8-character ID comes back as is. prmId must not be Nothing while conversion is on, because
    ''' its Length is read. A width of 0 turns every ID into "". The three other Convert functions
    ''' follow the same steps with their own flag and width.
    ''' </summary>
    Public Function ConvertWritePatientId(ByVal prmId As String) As String

        Dim strPatientId As String = ""

        If Not IsPatientIdWriteConv Then
            Return prmId
        End If

        strPatientId = prmId
        If strPatientId.Length < PatientIDWriteDegit Then
            strPatientId = strPatientId.PadLeft(PatientIDWriteDegit, "0"c)
            Return strPatientId
        End If

        If strPatientId.Length > PatientIDWriteDegit Then
            ' Substring from Length minus width keeps the last width characters, so the leading
            ' characters are the ones dropped.
            strPatientId = strPatientId.Substring(strPatientId.Length - PatientIDWriteDegit)
            Return strPatientId
        End If

        Return strPatientId

    End Function

    '------------------------------------------------------------------------------
    Public Function ConvertReadPatientId(ByVal prmId As String) As String

        Dim strPatientId As String = ""

        ' Same rule as the write side, but with the read flag and PatientIDReadDegit, so the two
        ' directions can use different widths, for example 10 on write and 8 on read.
        If Not _IsPatientIdReadConv Then
            Return prmId
        End If

        strPatientId = prmId
        If strPatientId.Length < PatientIDReadDegit Then
            strPatientId = strPatientId.PadLeft(PatientIDReadDegit, "0"c)
            Return strPatientId
        End If

        If strPatientId.Length > PatientIDReadDegit Then
            strPatientId = strPatientId.Substring(strPatientId.Length - PatientIDReadDegit)
            Return strPatientId
        End If

        Return strPatientId

    End Function

    ''' <summary>
    ''' Same padding and truncation for measurement IDs, with MeasIDWriteDegit as the width.
    ''' </summary>
    Public Function ConvertWriteMeasId(ByVal prmID As String) As String

        Dim strCaseno As String = ""

        If Not _IsMeasIdWriteConv Then
            Return prmID
        End If

        strCaseno = prmID
        If strCaseno.Length < MeasIDWriteDegit Then
            strCaseno = strCaseno.PadLeft(MeasIDWriteDegit, "0"c)
            Return strCaseno
        End If

        If strCaseno.Length > MeasIDWriteDegit Then
            strCaseno = strCaseno.Substring(strCaseno.Length - MeasIDWriteDegit)
            Return strCaseno
        End If

        Return strCaseno

    End Function

    ''' <summary>
    ''' Read-direction counterpart for measurement IDs, using MeasIDReadDegit.
    ''' </summary>
    Public Function ConvertReadMeasId(ByVal prmID As String) As String

        Dim strCaseno As String = ""

        If Not _IsMeasIdReadConv Then
            Return prmID
        End If

        strCaseno = prmID
        If strCaseno.Length < MeasIDReadDegit Then
            strCaseno = strCaseno.PadLeft(MeasIDReadDegit, "0"c)
            Return strCaseno
        End If

        If strCaseno.Length > MeasIDReadDegit Then
            strCaseno = strCaseno.Substring(strCaseno.Length - MeasIDReadDegit)
            Return strCaseno
        End If

        Return strCaseno

    End Function

#End Region


End Class
