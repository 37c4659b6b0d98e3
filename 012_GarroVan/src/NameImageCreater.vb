' Draws a 176x64 PNG with up to three text rows about a patient and saves it in the application's
' base directory. The caller picks the lookup key with SetSerial or SetPatient. A settings DataRow
' given to MakeBitMap then says what each row shows: codes 0 to 3 select the patient ID, kana
' name, kanji name or clinic name read from the database, and code 4 uses the row's own text. The
' constructor opens the DBCommon connection that every lookup reuses. Text is wrapped by
' MyCommon.AdjustImageString, placed by a nine-way alignment string and saved under a timestamped
' name, whose suffix lets ImageClear find and remove images from earlier days.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO
Imports GarroVan.Common

Public Class NameImageCreater

    ''' <summary>
    ''' The suffix ends every saved image name, and ImageClear finds images by it, so changing it
    ''' leaves older files unfound.
    ''' </summary>
    Public Const ProcessPingName As String = "_registHid.png"
    ''' <summary>
    ''' Chooses whether lookups use _CardSerial or _PatientId. Until a setter runs it holds Serial,
    ''' the enum's zero value.
    ''' </summary>
    Private _Datamode As DataType
    Private _db As DBCommon
    Private _CardSerial As String
    Private _PatientId As String

    ''' <summary>
    ''' Holder for an image path together with header, data and end byte blocks.
    ''' </summary>
    Public Class clsImageData
        Public Property ImagePath As String
        Public Property HeaderBlock As Byte()
        Public Property DataBlock As List(Of Byte())
        Public Property EndBlock As Byte()
    End Class

    Private Enum DataType
        Serial
        Patient
    End Enum
    ''' <summary>
    ''' If connecting fails, the error is only shown in a message box. Later lookups then fail
    ''' inside their own Try blocks and return their defaults.
    ''' </summary>
    Public Sub New()
        Try
            _db = New Common.DBCommon()
            _db.Connect()
        Catch ex As Exception
            MessageBox.Show("Name image creation initial error:" + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each setter stores its key and switches the mode, so the most recent call decides which key
    ''' is used; the other field keeps its old value.
    ''' </summary>
    Public Sub SetSerial(ByVal prmSerial As String)
        _Datamode = DataType.Serial
        _CardSerial = prmSerial
    End Sub
    Public Sub SetPatient(ByVal prmPatient As String)
        _Datamode = DataType.Patient
        _PatientId = prmPatient
    End Sub

    Private Function MakeBitMap(ByVal prmDtRow As System.Data.DataRow) As String
        'フォント
        Dim rowTitleFont As System.Drawing.Font
        'ステータス色
        Dim statBrush As System.Drawing.SolidBrush
        Dim imageFile As String
        Dim tmpBackColor As System.Drawing.Color
        Dim NAME_IMAGE_FONT_COLOR As String
        Dim NAME_IMAGE_FONT_NAME As String
        Dim NAME_IMAGE_FONT_SIZE As Single
        Dim NAME_IMAGE_FONT_STYLE As String
        Dim NAME_IMAGE_ALIGIN As String = ""
        Dim ROW_1_CONTENT_TYPE, ROW_2_CONTENT_TYPE, ROW_3_CONTENT_TYPE As String
        Dim ROW_1_ANY_CONTENT, ROW_2_ANY_CONTENT, ROW_3_ANY_CONTENT As String
        Dim Height As Integer
        Dim width As Integer

        ROW_1_CONTENT_TYPE = prmDtRow.Item("ROW_1_CONTENT_TYPE")
        ROW_2_CONTENT_TYPE = prmDtRow.Item("ROW_2_CONTENT_TYPE")
        ROW_3_CONTENT_TYPE = prmDtRow.Item("ROW_3_CONTENT_TYPE")
        ROW_1_ANY_CONTENT = prmDtRow.Item("ROW_1_ANY_CONTENT")
        ROW_2_ANY_CONTENT = prmDtRow.Item("ROW_2_ANY_CONTENT")
        ROW_3_ANY_CONTENT = prmDtRow.Item("ROW_3_ANY_CONTENT")

        NAME_IMAGE_FONT_NAME = prmDtRow.Item("NAME_IMAGE_FONT_NAME")
        NAME_IMAGE_FONT_SIZE = prmDtRow.Item("NAME_IMAGE_FONT_SIZE")
        NAME_IMAGE_FONT_STYLE = prmDtRow.Item("NAME_IMAGE_FONT_STYLE")
        NAME_IMAGE_FONT_COLOR = prmDtRow.Item("NAME_IMAGE_FONT_COLOR")
        ' imageFile first holds the background colour string and is reused later for the saved
        ' file's path.
        imageFile = prmDtRow.Item("NAME_IMAGE_BACK_COLOR")
        NAME_IMAGE_ALIGIN = prmDtRow.Item("NAME_IMAGE_ALIGIN")

        '生成するビットマップのサイズ
        Height = 64
        width = 176

        'ビットマップインスタンス生成
        Dim deschul As Bitmap = New Bitmap(width, Height, PixelFormat.Format24bppRgb)
        Dim grp As Graphics = Nothing
        Dim sf As StringFormat = Nothing
        Dim backBrush As System.Drawing.SolidBrush = Nothing
        Try

        grp = Graphics.FromImage(deschul)


        'フォント情報
        rowTitleFont = New System.Drawing.Font(NAME_IMAGE_FONT_NAME, NAME_IMAGE_FONT_SIZE, CType(NAME_IMAGE_FONT_STYLE, System.Drawing.FontStyle))

        'ステータス色を指定
        statBrush = New System.Drawing.SolidBrush(ColorTranslator.FromHtml(NAME_IMAGE_FONT_COLOR))

        Dim nYPos As Single

        sf = New StringFormat

        Dim nTopMarginHeight As Single = 0.0!
        Dim nY As Single = 0.0!
        Dim nX As Single = 0.0!
        Dim nHeight As Single = 0.0
        Dim nRowHeight As Single = 0.0
        Dim nBottomMargin As Single = 0.0
        Dim nSidemargin As Single = 0.0
        Dim nTopmargin As Single = 0.0
        Dim nRowSpace As Single = 0.0

        tmpBackColor = ColorTranslator.FromHtml(imageFile)

        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        grp.PixelOffsetMode = PixelOffsetMode.HighQuality
        grp.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        grp.SmoothingMode = SmoothingMode.AntiAlias

        ' A 2-pixel side margin sets the wrap width to 174 while wrapping; it is reset to 1 before
        ' drawing.
        nSidemargin = 2.0!
        nTopmargin = 2.0!

        '背景色を設定する
        grp.Clear(tmpBackColor)

        '次元最大サイズ
        Dim m_SizeMeasure As SizeF

        Dim strImageLine As String = ""
        Dim imageLine(2) As String
        imageLine(0) = GetRowItem(ROW_1_CONTENT_TYPE, ROW_1_ANY_CONTENT)
        '行1 データ無しを考慮する
        If imageLine(0) = "" Then
            ' Row 1 falls back to a space so that it always gives a line, and the height of that
            ' line becomes nRowHeight, the step between rows.
            imageLine(0) = " "
        End If

        imageLine(1) = GetRowItem(ROW_2_CONTENT_TYPE, ROW_2_ANY_CONTENT)
        imageLine(2) = GetRowItem(ROW_3_CONTENT_TYPE, ROW_3_ANY_CONTENT)

        ' Rows 2 and 3 are added even when empty, so each shown row ends up as at least one line,
        ' and a wrapped row adds more.
        For idx As Integer = 0 To imageLine.Length - 1
            If idx > 0 Then
                strImageLine = strImageLine & vbNewLine & MyCommon.AdjustImageString(imageLine(idx), grp, rowTitleFont, width - nSidemargin)
            Else
                strImageLine = MyCommon.AdjustImageString(imageLine(idx), grp, rowTitleFont, width - nSidemargin)
            End If
        Next

        Dim Splitline = strImageLine.Split(vbNewLine)

        '最大高さを取り出す
        For idx As Integer = 0 To Splitline.Length - 1
            ' These Replace calls strip any CR or LF left on a piece, whichever character the
            ' split used to separate the lines.
            Splitline(idx) = Splitline(idx).Replace(vbLf, "")
            Splitline(idx) = Splitline(idx).Replace(vbCr, "")
            Splitline(idx) = Splitline(idx).Replace(vbCrLf, "")
            Splitline(idx) = Splitline(idx).Replace(vbNewLine, "")
            ' Summed line heights give the block height used for vertical alignment; only the
            ' first line's height is used as the row step.
            m_SizeMeasure = grp.MeasureString(Splitline(idx), rowTitleFont, CInt(width - nSidemargin), sf)
            nHeight = nHeight + m_SizeMeasure.Height
            '一行の分だけ取り出す
            If (idx = 0) Then
                nRowHeight = m_SizeMeasure.Height
            End If
        Next

        '上下左右の位置を決める
        nBottomMargin = 1.0!
        nSidemargin = 1.0!
        nTopMarginHeight = 1.0!


        nRowSpace = 0.0!

        'Y軸開始点を決める
        If (NAME_IMAGE_ALIGIN.Equals("Align top left") _
                    Or NAME_IMAGE_ALIGIN.Equals("Align top center") _
                    Or NAME_IMAGE_ALIGIN.Equals("Align top right")) Then
            'Top
            nY = nTopMarginHeight
        ElseIf (NAME_IMAGE_ALIGIN.Equals("Align middle left") _
                   Or NAME_IMAGE_ALIGIN.Equals("Align middle center") _
                   Or NAME_IMAGE_ALIGIN.Equals("Align middle right")) Then
            'middle
            nY = (Height - (nHeight)) / 2.0!
        Else
            'Bottom
            nY = Height - nHeight - nBottomMargin
        End If


        ' Each line is measured again at the full 176 width to get its own width for horizontal
        ' placement.
        For idx As Integer = 0 To Splitline.Length - 1

            '行の次元を取り出す
            m_SizeMeasure = grp.MeasureString(Splitline(idx), rowTitleFont, width, sf)

            'マルチラインにてPrint関数を呼び出す為
            'Ｙ軸再調整

            nYPos = nY + (idx * nRowHeight) + (idx * nRowSpace)

            '格行のXを決める
            'align identification
            If (NAME_IMAGE_ALIGIN.Equals("Align top left") _
                 Or NAME_IMAGE_ALIGIN.Equals("Align middle left") _
                 Or NAME_IMAGE_ALIGIN.Equals("Align bottom left")) Then
                'left
                nX = nSidemargin
            ElseIf (NAME_IMAGE_ALIGIN.Equals("Align top center") _
                     Or NAME_IMAGE_ALIGIN.Equals("Align middle center") _
                     Or NAME_IMAGE_ALIGIN.Equals("Align bottom center")) Then
                'center
                nX = (width - m_SizeMeasure.Width) / 2.0!
            Else
                'right
                nX = width - m_SizeMeasure.Width - nSidemargin
            End If
            grp.DrawString(Splitline(idx), rowTitleFont, statBrush, nX, nYPos)
            '次の行を処理する
        Next

        'デフォルト色を設定する
        backBrush = New System.Drawing.SolidBrush(tmpBackColor)
        '上部
        grp.FillRectangle(backBrush, New Drawing.Rectangle(0, 0, deschul.Width, nTopMarginHeight))
        '左部
        grp.FillRectangle(backBrush, New Drawing.Rectangle(0, 0, nSidemargin, deschul.Height))
        '右部
        grp.FillRectangle(backBrush, New Drawing.Rectangle(deschul.Width - nSidemargin, 0, deschul.Width, deschul.Height))
        '下部
        grp.FillRectangle(backBrush, New Drawing.Rectangle(0, deschul.Height - nBottomMargin, deschul.Width, deschul.Height))

        'Resource解放
        grp.Dispose()

        '画像を保存する
        imageFile = AppDomain.CurrentDomain.BaseDirectory & DateAndTime.Now.ToString("yyyyMMddHHmmss") & "_" & Guid.NewGuid().ToString("N") & ProcessPingName
        deschul.Save(imageFile, System.Drawing.Imaging.ImageFormat.Png)
        deschul.Dispose()
        ' Set to Nothing so that the Finally block does not dispose the bitmap a second time.
        deschul = Nothing

        Return imageFile
        Finally
            If backBrush IsNot Nothing Then backBrush.Dispose()
            If sf IsNot Nothing Then sf.Dispose()
            If statBrush IsNot Nothing Then statBrush.Dispose()
            If rowTitleFont IsNot Nothing Then rowTitleFont.Dispose()
            If grp IsNot Nothing Then grp.Dispose()
            If deschul IsNot Nothing Then deschul.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deletes images from earlier days and keeps today's. The first 8 characters of each matching
    ''' name are compared as text with today's yyyyMMdd; fixed-width digits make text order match
    ''' date order.
    ''' </summary>
    Public Shared Sub ImageClear()

        Dim df As System.Collections.Generic.List(Of String) = New List(Of String)

        '作成するビットマップのフォルダ情報を取得
        Dim di As System.IO.DirectoryInfo = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)

        Dim nowdate As String = DateAndTime.Now.ToString("yyyyMMdd")

        For Each f As FileInfo In di.GetFiles

            Dim filesystem As String = Path.GetFileName(f.Name).ToString

            If filesystem.IndexOf(ProcessPingName) >= 0 Then
                df.Add(f.Name)
            End If

        Next

        For i As Integer = 0 To df.Count - 1
            Dim day As String = Path.GetFileName(df.Item(i).Substring(0, 8))
            If nowdate > day Then
                File.Delete(Path.Combine(di.FullName, df.Item(i)))
            End If
        Next

    End Sub

    ''' <summary>
    ''' SQL文字列リテラル用に値をエスケープする
    ''' </summary>
    Private Shared Function EscapeSqlValue(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    Private Function GetRowItem(ByVal prmRowType As String, ByVal prmText As String) As String
        Dim rtnString As String = ""

        ' prmRowType is a string compared with a number, so the comparison converts it at run
        ' time; "4" selects the row's own text and every other code goes to the database lookup.
        If prmRowType = 4 Then
            rtnString = prmText
        Else
            rtnString = GetRowItemFromType(prmRowType)
        End If

        Return rtnString
    End Function
    ''' <summary>
    ''' Codes other than "0" to "3" leave the row empty.
    ''' </summary>
    Private Function GetRowItemFromType(ByVal prmStr As String) As String
        Dim rtnStr As String = ""

        Select Case prmStr
            Case "0"
                rtnStr = GetPatientID()
            Case "1"
                rtnStr = GetPatientNameKana()
            Case "2"
                rtnStr = GetPatientName()
            Case "3"
                rtnStr = GetClinicName()
        End Select
        Return rtnStr
    End Function

    Private Function GetPatientID() As String
        Dim rtnStr As String = ""


        If _Datamode = DataType.Patient Then
            rtnStr = GetPatientIDFromPatientID()
        Else
            rtnStr = GetPatientIDFromSerial()
        End If

        Return rtnStr
    End Function

    ''' <summary>
    ''' Only the first matching row is read. No match makes Rows(0) throw, and the Catch then
    ''' returns the initial empty string.
    ''' </summary>
    Private Function GetPatientIDFromSerial() As String

        Dim target As String = ""
        Dim pid As String = ""
        Dim dt As DataTable
        Try

            target = "SELECT * FROM INF_PATIENT WHERE CARD_SERIAL='" & EscapeSqlValue(_CardSerial) & "'"
            dt = _db.GetDataTable(target)

            pid = dt.Rows(0).Item("PATIENT_ID").ToString
            Return pid
        Catch ex As Exception
            Return pid
        End Try
    End Function

    Private Function GetPatientIDFromPatientID() As String

        Dim target As String = ""
        Dim pid As String = ""
        Dim dt As DataTable
        Try

            target = "SELECT * FROM INF_PATIENT WHERE PATIENT_ID='" & EscapeSqlValue(_PatientId) & "'"
            dt = _db.GetDataTable(target)

            pid = dt.Rows(0).Item("PATIENT_ID").ToString
            Return pid
        Catch ex As Exception
            Return pid
        End Try
    End Function

    Private Function GetPatientNameKana() As String
        Dim rtnStr As String = ""

        If _Datamode = DataType.Patient Then
            rtnStr = GetPatientNameKanaFromPatientId()
        Else
            rtnStr = GetPatientNameKanaFromSerial()
        End If


        Return rtnStr
    End Function

    Private Function GetPatientNameKanaFromSerial() As String

        ' The name lookups start at a single space instead of an empty string, so a failed lookup
        ' still gives text with a space in it.
        Dim name As String = " "
        Dim target As String = ""
        Dim dt As DataTable

        Try
            target = "SELECT * FROM INF_PATIENT WHERE CARD_SERIAL='" & EscapeSqlValue(_CardSerial) & "'"
            dt = _db.GetDataTable(target)

            name = dt.Rows(0).Item("NAME_KANA").ToString
            Return name
        Catch ex As Exception
            Return name
        End Try

    End Function
    Private Function GetPatientName() As String

        Dim rtnStr As String = ""

        If _Datamode = DataType.Patient Then
            rtnStr = GetPatientNameFromPatientID()
        Else
            rtnStr = GetPatientNameFromSerial()
        End If

        Return rtnStr
    End Function

    Private Function GetPatientNameKanaFromPatientId() As String

        Dim name As String = " "
        Dim target As String = ""
        Dim dt As DataTable

        Try
            target = "SELECT * FROM INF_PATIENT WHERE PATIENT_ID='" & EscapeSqlValue(_PatientId) & "'"
            dt = _db.GetDataTable(target)

            name = dt.Rows(0).Item("NAME_KANA").ToString
            Return name
        Catch ex As Exception
            Return name
        End Try

    End Function
    Private Function GetPatientNameFromSerial() As String

        Dim name As String = " "
        Dim target As String = ""
        Dim dt As DataTable

        Try
            target = "SELECT * FROM INF_PATIENT WHERE CARD_SERIAL='" & EscapeSqlValue(_CardSerial) & "'"
            dt = _db.GetDataTable(target)

            name = dt.Rows(0).Item("NAME_KANJI").ToString
            Return name
        Catch ex As Exception
            Return name
        End Try

    End Function

    Private Function GetPatientNameFromPatientID() As String

        Dim name As String = " "
        Dim target As String = ""
        Dim dt As DataTable

        Try
            target = "SELECT * FROM INF_PATIENT WHERE PATIENT_ID='" & EscapeSqlValue(_PatientId) & "'"
            dt = _db.GetDataTable(target)

            name = dt.Rows(0).Item("NAME_KANJI").ToString
            Return name
        Catch ex As Exception
            Return name
        End Try

    End Function
    ''' <summary>
    ''' INF_MASTER has no filter, so the clinic name comes from whichever row is returned first.
    ''' </summary>
    Private Function GetClinicName() As String
        Dim name As String = " "
        Dim target As String = ""
        Dim dt As DataTable

        Try
            target = "SELECT * FROM INF_MASTER"
            dt = _db.GetDataTable(target)

            name = dt.Rows(0).Item("CLINIC_NAME").ToString
            Return name
        Catch ex As Exception
            Return name
        End Try

    End Function
End Class
