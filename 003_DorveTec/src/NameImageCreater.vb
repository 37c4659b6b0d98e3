' Draws up to three lines of patient or clinic text into a 176x64 PNG, reads it back as image data
' through clsImageMng, then deletes the file. SetSerial or SetPatient should be called first,
' because the mode they set decides whether patient lookups match INF_PATIENT by card serial or by
' patient ID. MakeNameImageData fetches this machine's layout row from MST_METER_IMAGE, MakeBitMap
' draws the lines with that row's font, colours and alignment, and GetRowItem supplies each line's
' text. ImageClear later removes leftover PNGs whose names start with an earlier date.
Imports System.Drawing
Imports SVHIDCS
Imports DorveTec.Common

Public Class NameImageCreater
    Private _db As DBCommon
    Private _Datamode As DataType
    Private _CardSerial As String
    Private _PatientId As String

    Private Enum DataType
        Serial
        Patient
    End Enum
    ''' <summary>
    ''' One connection is opened here and used by every later lookup. If creating or connecting
    ''' fails, the error is only shown in a message box and construction still completes.
    ''' </summary>
    Public Sub New()
        Try
            _db = New DBCommon
            _db.Connect()
        Catch ex As Exception
            MessageBox.Show("名前画像作成初期エラー" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Whichever of SetSerial or SetPatient was called last decides the mode. If neither was
    ''' called, the mode is Serial (the enum's zero value) and _CardSerial is Nothing, so each
    ''' lookup throws inside its Try and returns its default.
    ''' </summary>
    Public Sub SetSerial(prmSerial As String)
        _Datamode = DataType.Serial
        _CardSerial = prmSerial
    End Sub
    Public Sub SetPatient(prmPatient As String)
        _Datamode = DataType.Patient
        _PatientId = prmPatient
    End Sub

    ''' <summary>
    ''' At least one MST_METER_IMAGE row must exist for Environment.MachineName, because Rows(0)
    ''' throws otherwise and nothing here catches it. The PNG is deleted as soon as NameImageData
    ''' has been read from clsImageMng.
    ''' </summary>
    Public Function MakeNameImageData() As clsImageMng.clsImageData
        Dim Img As New clsImageMng.clsImageData
        Dim _dt As DataTable = _db.GetDataTable("SELECT * FROM MST_METER_IMAGE WHERE TERM_ID ='" & System.Environment.MachineName & "'")
        Dim pName As String = MakeBitMap(_dt.Rows(0))
        Dim NameImage As New clsImageMng
        NameImage.NameImagePath = pName
        Img = NameImage.NameImageData
        System.IO.File.Delete(pName)
        Return Img
    End Function

    ''' <summary>
    ''' Every column is read by implicit conversion, so a DBNull value or a non-numeric font size
    ''' throws before any drawing starts.
    ''' </summary>
    Private Function MakeBitMap(prmDtRow As DataRow) As String

        Dim bmImgSample As Bitmap
        Dim PictureFilePath As String = ""
        Dim RowTypeL1 As String = prmDtRow("ROW_1_CONTENT_TYPE")
        Dim RowTypeL2 As String = prmDtRow("ROW_2_CONTENT_TYPE")
        Dim RowTypeL3 As String = prmDtRow("ROW_3_CONTENT_TYPE")
        Dim RowL1 As String = prmDtRow("ROW_1_ANY_CONTENT")
        Dim RowL2 As String = prmDtRow("ROW_2_ANY_CONTENT")
        Dim RowL3 As String = prmDtRow("ROW_3_ANY_CONTENT")
        Dim FontName As String = prmDtRow("NAME_IMAGE_FONT_NAME")
        Dim FontSize As Single = prmDtRow("NAME_IMAGE_FONT_SIZE")
        Dim FontStyle As String = prmDtRow("NAME_IMAGE_FONT_STYLE")
        Dim FontColor As String = prmDtRow("NAME_IMAGE_FONT_COLOR")
        Dim _BackColor As String = prmDtRow("NAME_IMAGE_BACK_COLOR")
        Dim ImageAligin As String = prmDtRow("NAME_IMAGE_ALIGIN")

        Dim NAME_PIXEL_VERTICAL_SIZE = 64
        Dim NAME_PIXEL_HOLIZON_SIZE = 176

        ' 名前作成用イメージサイズ
        Dim ImgHeight As Integer = NAME_PIXEL_VERTICAL_SIZE
        Dim ImgWidth As Integer = NAME_PIXEL_HOLIZON_SIZE

        bmImgSample = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format24bppRgb)

        Dim gr As Graphics = Nothing
        Dim fnt As Font = Nothing
        Dim BackGroundBrush As SolidBrush = Nothing
        Dim _sf As StringFormat = Nothing
        Try

        gr = Graphics.FromImage(bmImgSample)

        ' NAME_IMAGE_FONT_STYLE holds the integer value of the FontStyle flags; for example "3"
        ' gives Bold plus Italic (1 + 2).
        fnt = New Font(FontName, FontSize, CType(CInt(FontStyle), System.Drawing.FontStyle))
        ' Despite its name, this brush draws the text in NAME_IMAGE_FONT_COLOR.
        ' NAME_IMAGE_BACK_COLOR is used for the Clear call and the border.
        BackGroundBrush = New SolidBrush(ColorTranslator.FromHtml(FontColor))
        _sf = New StringFormat

        Dim _Size As SizeF
        Dim _yAlign As Single = 0
        Dim _xAlign As Single = 0
        Dim _Adj As Single = 0
        Dim TotalHeight As Single = 0
        Dim LineHeight As Single = 0
        Dim yGap As Single = 0
        Dim xGap As Single = 0
        Dim xAlignGap As Single = 0
        Dim LeftGap As Single = 0
        Dim RightGap As Single = 0

        Dim Color As Color = ColorTranslator.FromHtml(_BackColor)

        _sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' _Adj starts as a 2-pixel margin, so wrapping and measuring use 174 of the 176 pixels. It
        ' is reused later as each line's x position.
        _Adj = 2
        gr.Clear(Color)
        Dim ResultText As String = ""
        Dim aRowLine(2) As String

        aRowLine(0) = GetRowItem(RowTypeL1, RowL1)
        If aRowLine(0) = "" Then aRowLine(0) = " "
        aRowLine(1) = GetRowItem(RowTypeL2, RowL2)
        aRowLine(2) = GetRowItem(RowTypeL3, RowL3)

        ' The three lines are fitted to 174 pixels by AdjustImageString and joined with CRLF so
        ' they can be split apart again afterwards.
        For i As Integer = 0 To aRowLine.Length - 1
            If i > 0 Then
                ResultText &= vbCrLf & MyCommon.AdjustImageString(aRowLine(i), gr, fnt, NAME_PIXEL_HOLIZON_SIZE - _Adj)
            Else
                ResultText = MyCommon.AdjustImageString(aRowLine(i), gr, fnt, NAME_PIXEL_HOLIZON_SIZE - _Adj)
            End If
        Next
        ' Splitting on CR leaves each LF at the start of the following piece. The Replace calls
        ' below strip it, so any break that AdjustImageString returned also becomes a line of its
        ' own.
        aRowLine = ResultText.Split(vbCr)

        For i As Integer = 0 To aRowLine.Length - 1
            aRowLine(i) = aRowLine(i).Replace(vbLf, "")
            aRowLine(i) = aRowLine(i).Replace(vbCr, "")
            aRowLine(i) = aRowLine(i).Replace(vbCrLf, "")
            aRowLine(i) = aRowLine(i).Replace(vbCrLf, "")
            _Size = gr.MeasureString(aRowLine(i), fnt, NAME_PIXEL_HOLIZON_SIZE - _Adj, _sf)
            TotalHeight += _Size.Height
            If i = 0 Then
                LineHeight = _Size.Height
            End If
        Next

        yGap = 1
        xGap = 1
        xAlignGap = 0
        LeftGap = 1
        RightGap = 1

        ' Vertical start: top is 1 pixel down, and middle centres the block, e.g. three 16-pixel
        ' lines give (64-48)/2 = 8. Any other string, including an unrecognised one, is treated as
        ' bottom: 64-48-1 = 15.
        If ImageAligin.Equals("Align top left") Or ImageAligin.Equals("Align top center") Or ImageAligin.Equals("Align top right") Then
            _yAlign = yGap
        ElseIf ImageAligin.Equals("Align middle left") Or ImageAligin.Equals("Align middle center") Or ImageAligin.Equals("Align middle right") Then
            _yAlign = (ImgHeight - TotalHeight) / 2
        Else
            _yAlign = ImgHeight - TotalHeight - xGap

        End If

        For i As Integer = 0 To aRowLine.Length - 1
            ' Horizontal placement measures against the full 176 pixels, not the 174 used for
            ' wrapping.
            _Size = gr.MeasureString(aRowLine(i), fnt, NAME_PIXEL_HOLIZON_SIZE, _sf)

            ' _xAlign is actually line i's y coordinate: the start plus i line heights, giving 8,
            ' 24, 40 in the middle example above.
            _xAlign = _yAlign + (i * LineHeight) + (i * xAlignGap)

            'Position of the X
            If ImageAligin.Equals("Align top left") Or ImageAligin.Equals("Align middle left") Or ImageAligin.Equals("Align bottom left") Then
                _Adj = LeftGap
            ElseIf ImageAligin.Equals("Align top center") Or ImageAligin.Equals("Align middle center") Or ImageAligin.Equals("Align bottom center") Then
                _Adj = (NAME_PIXEL_HOLIZON_SIZE - _Size.Width) / 2
            Else
                _Adj = NAME_PIXEL_HOLIZON_SIZE - _Size.Width - RightGap
            End If

            gr.DrawString(aRowLine(i), fnt, BackGroundBrush, _Adj, _xAlign)
        Next

        ' Repaints a 1-pixel border in the background colour over any text that reached the edges.
        ' The right and bottom rectangles run past the bitmap and are clipped to it.
        Using FrameBrush As New SolidBrush(Color)
            gr.FillRectangle(FrameBrush, New Rectangle(0, 0, bmImgSample.Width, yGap))
            gr.FillRectangle(FrameBrush, New Rectangle(0, 0, LeftGap, bmImgSample.Height))
            gr.FillRectangle(FrameBrush, New Rectangle(bmImgSample.Width - RightGap, 0, bmImgSample.Width, bmImgSample.Height))
            gr.FillRectangle(FrameBrush, New Rectangle(0, bmImgSample.Height - xGap, bmImgSample.Width, bmImgSample.Height))
        End Using

        gr.Dispose()

        ' The name starts with yyyyMMdd, which ImageClear reads back; a GUID keeps two images
        ' made in the same second apart.
        PictureFilePath = AppDomain.CurrentDomain.BaseDirectory & Now.ToString("yyyyMMddHHmmss") & "_" & Guid.NewGuid().ToString("N") & ProcessPingName
        bmImgSample.Save(PictureFilePath, System.Drawing.Imaging.ImageFormat.Png)

        bmImgSample.Dispose()
        ' Setting the variable to Nothing stops the Finally block from disposing the bitmap a
        ' second time.
        bmImgSample = Nothing

        Return PictureFilePath
        Finally
            ' This runs after success and after any drawing or saving error, releasing the GDI+
            ' objects. The exception still reaches MakeNameImageData's caller.
            If _sf IsNot Nothing Then _sf.Dispose()
            If BackGroundBrush IsNot Nothing Then BackGroundBrush.Dispose()
            If fnt IsNot Nothing Then fnt.Dispose()
            If gr IsNot Nothing Then gr.Dispose()
            If bmImgSample IsNot Nothing Then bmImgSample.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' This suffix marks a file as made by this class, and ImageClear only touches names that
    ''' contain it.
    ''' </summary>
    Public Const ProcessPingName As String = "_registHid.png"


    ''' <summary>
    ''' Files from the current day are kept. The first eight characters are compared as strings
    ''' against today's yyyyMMdd, which orders correctly because both sides are fixed-width digits.
    ''' Any matching name is at least as long as ProcessPingName, so Substring(0, 8) cannot run
    ''' short.
    ''' </summary>
    Public Shared Sub ImageClear()

        Dim OkiFiles As New List(Of String)

        Dim info As New System.IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Dim NowDate As String = Now.ToString("yyyyMMdd")

        For Each dr As System.IO.FileInfo In info.GetFiles
            If System.IO.Path.GetFileName(dr.Name).ToString.IndexOf(ProcessPingName) >= 0 Then
                OkiFiles.Add(dr.Name)
            End If
        Next

        For i = 0 To OkiFiles.Count - 1
            Dim FileDate As String = System.IO.Path.GetFileName(OkiFiles.Item(i).Substring(0, 8))
            If NowDate > FileDate Then
                System.IO.File.Delete(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, OkiFiles.Item(i)))
            End If
        Next

    End Sub

#Region "非公開関数"

    ''' <summary>
    ''' Type 4 prints the row's own fixed text, and every other type is looked up. Because the
    ''' String is compared with a numeric Case, it is converted to a number, so a non-numeric type
    ''' throws.
    ''' </summary>
    Private Function GetRowItem(prmRowType As String, prmText As String) As String
        Dim ReturnValue As String = ""

        Select Case prmRowType
            Case 4
                ReturnValue = prmText
            Case Else
                ReturnValue = GetRowItemFromType(prmRowType)
        End Select

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Types 0 to 3 give patient ID, kana name, kanji name and clinic name. Any other value leaves
    ''' the line empty.
    ''' </summary>
    Private Function GetRowItemFromType(prmStr As String) As String
        Dim ReturnValue As String = ""

        Select Case prmStr
            Case "0"
                ReturnValue = GetPatientID()
            Case "1"
                ReturnValue = GetPatientNameKana()
            Case "2"
                ReturnValue = GetPatientName()
            Case "3"
                ReturnValue = GetClinicName()
        End Select

        Return ReturnValue
    End Function

    ''' <summary>
    ''' The card-serial or patient-ID variant is chosen by the mode that SetSerial or SetPatient
    ''' stored.
    ''' </summary>
    Private Function GetPatientID() As String
        Dim ReturnSTR As String = ""

        If _Datamode = DataType.Patient Then
            ReturnSTR = GetPatientIDFromPatientID()
        Else
            ReturnSTR = GetPatientIDFromSerial()
        End If

        Return ReturnSTR
    End Function

#Region "Patient ID"
    ''' <summary>
    ''' The first matching INF_PATIENT row is used, and quotes are doubled to keep the SQL literal
    ''' intact. No match, a null column or a query error all return an empty string.
    ''' </summary>
    Private Function GetPatientIDFromSerial() As String
        Dim ReturnSTR As String = ""
        Try
            Dim SQL As String
            SQL = "SELECT * FROM INF_PATIENT WHERE CARD_SERIAL='" & _CardSerial.Replace("'", "''") & "'"
            ReturnSTR = _db.GetDataTable(SQL).Rows(0)("PATIENT_ID")
        Catch ex As Exception
            Return ReturnSTR
        End Try
        Return ReturnSTR
    End Function
    ''' <summary>
    ''' The ID is looked up again rather than returning _PatientId, so an ID missing from
    ''' INF_PATIENT prints as empty.
    ''' </summary>
    Private Function GetPatientIDFromPatientID() As String
        Dim ReturnSTR As String = ""
        Try
            Dim SQL As String
            SQL = "SELECT * FROM INF_PATIENT WHERE PATIENT_ID='" & _PatientId.Replace("'", "''") & "'"
            ReturnSTR = _db.GetDataTable(SQL).Rows(0)("PATIENT_ID")
        Catch ex As Exception
            Return ReturnSTR
        End Try
        Return ReturnSTR
    End Function
#End Region

    Private Function GetPatientNameKana() As String
        Dim ReturnSTR As String = ""

        If _Datamode = DataType.Patient Then
            ReturnSTR = GetPatientNameKanaFromPatientId()
        Else
            ReturnSTR = GetPatientNameKanaFromSerial()
        End If

        Return ReturnSTR

    End Function

#Region "Patient NAME KANA"
    ''' <summary>
    ''' The name lookups default to a single space, unlike the empty default of the ID lookups, so a
    ''' failed name still yields a non-empty line.
    ''' </summary>
    Private Function GetPatientNameKanaFromSerial() As String
        Dim ReturnSTR As String = " "

        Try
            Dim SQL As String
            SQL = "SELECT * FROM INF_PATIENT WHERE CARD_SERIAL='" & _CardSerial.Replace("'", "''") & "'"
            ReturnSTR = _db.GetDataTable(SQL).Rows(0)("NAME_KANA")
        Catch ex As Exception
            Return ReturnSTR
        End Try

        Return ReturnSTR
    End Function
    Private Function GetPatientName() As String
        Dim ReturnSTR As String = ""

        If _Datamode = DataType.Patient Then
            ReturnSTR = GetPatientNameFromPatientID()
        Else
            ReturnSTR = GetPatientNameFromSerial()
        End If

        Return ReturnSTR

    End Function

    Private Function GetPatientNameKanaFromPatientId() As String
        Dim ReturnSTR As String = " "

        Try
            Dim SQL As String
            SQL = "SELECT * FROM INF_PATIENT WHERE PATIENT_ID='" & _PatientId.Replace("'", "''") & "'"
            ReturnSTR = _db.GetDataTable(SQL).Rows(0)("NAME_KANA")
        Catch ex As Exception
            Return ReturnSTR
        End Try

        Return ReturnSTR
    End Function
#End Region

    Private Function GetPatientNameFromSerial() As String
        Dim ReturnSTR As String = " "

        Try
            Dim SQL As String
            SQL = "SELECT * FROM INF_PATIENT WHERE CARD_SERIAL='" & _CardSerial.Replace("'", "''") & "'"
            ReturnSTR = _db.GetDataTable(SQL).Rows(0)("NAME_KANJI")
        Catch ex As Exception
            Return ReturnSTR
        End Try

        Return ReturnSTR
    End Function
    Private Function GetPatientNameFromPatientID() As String
        Dim ReturnSTR As String = " "

        Try
            Dim SQL As String
            SQL = "SELECT * FROM INF_PATIENT WHERE PATIENT_ID='" & _PatientId.Replace("'", "''") & "'"
            ReturnSTR = _db.GetDataTable(SQL).Rows(0)("NAME_KANJI")
        Catch ex As Exception
            Return ReturnSTR
        End Try

        Return ReturnSTR
    End Function
#End Region

    ''' <summary>
    ''' CLINIC_NAME is read from the first INF_MASTER row whatever the mode, and a space is returned
    ''' if the table is empty or the read fails.
    ''' </summary>
    Private Function GetClinicName() As String
        Dim ReturnSTR As String = " "

        Try
            Dim SQL As String
            SQL = "SELECT * FROM INF_MASTER"
            ReturnSTR = _db.GetDataTable(SQL).Rows(0)("CLINIC_NAME")
        Catch ex As Exception
            Return ReturnSTR
        End Try

        Return ReturnSTR

    End Function

    ''' <summary>
    ''' A holder for an image path plus header, data-block list and end-block bytes. Each property
    ''' stores and returns the reference it was given.
    ''' </summary>
    Public Class clsImageData
        Private _ImagePath As String
        Private _HeaderBlock As Byte()
        Private _DataBlock As List(Of Byte())
        Private _EndBlock As Byte()

        Public Property ImagePath As String
            Get
                Return _ImagePath
            End Get
            Set(value As String)
                _ImagePath = value
            End Set
        End Property

        Public Property HeaderBlock As Byte()
            Get
                Return _HeaderBlock
            End Get
            Set(value As Byte())
                _HeaderBlock = value
            End Set
        End Property

        Public Property DataBlock As List(Of Byte())
            Get
                Return _DataBlock
            End Get
            Set(value As List(Of Byte()))
                _DataBlock = value
            End Set
        End Property

        Public Property EndBlock As Byte()
            Get
                Return _EndBlock
            End Get
            Set(value As Byte())
                _EndBlock = value
            End Set
        End Property
    End Class

End Class
