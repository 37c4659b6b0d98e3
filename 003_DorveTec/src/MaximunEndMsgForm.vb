''' <summary>
''' Shows a topmost end notice with LockMessage's third message set, an optional caller-supplied
''' main message and Lock2.png from the application folder, then closes itself after LockMessage's
''' timer seconds. The constructors fill labels and load the image, Load fits the picture between
''' the two message labels and starts the timer, and Disposed releases the picture's bitmap.
''' </summary>
Public Class MaximunEndMsgForm

    Dim LockMessager As New LockMessage
    Const IMAGE_FILE_NAME As String = "Lock2.png"

    Public Sub New(ByVal prmMessage As String)
        MyBase.New()

        InitializeComponent()

        setMessage()

        'イメージセット
        SetImage()

        ' An empty argument keeps the text that setMessage already set, because setMessage runs
        ' first.
        If prmMessage <> "" Then
            lblMessage.Text = prmMessage
        End If

    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        setMessage()

        SetImage()

    End Sub

    Private Sub setMessage()
        lbltitle.Text = LockMessager.GetTitle3

        lblMessage.Text = LockMessager.GetMessage3

        lblSubMessage.Text = LockMessager.GetSubMessage3
    End Sub

    Private Sub SetImage()
        Try
            If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & IMAGE_FILE_NAME) Then
                Using img As Image = Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & IMAGE_FILE_NAME)
                    ' Copying into a new Bitmap lets the Using block release the file while the
                    ' form keeps its own image.
                    PicImg.Image = New Bitmap(img)
                End Using
            End If

        Catch ex As Exception
            MessageBox.Show("SetImage Error:" & ex.Message, "CalsaRix")
        End Try
    End Sub

    Private Sub EndMessageForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'ラベルの下さ
        Dim lblMessageEndLavel As Double = lblMessage.Top + lblMessage.Height + 10
        'ラベルの高さ
        Dim lblHeight As Double = (lblSubMessage.Top - 20) - lblMessageEndLavel

        '幅は高さの16/9
        Dim ImgWidth As Double = lblHeight * 1.7777777777777777

        ' A 90-pixel gap gives a 160-pixel-wide picture, a 16:9 shape centered across the form.
        PicImg.Width = ImgWidth
        PicImg.Height = lblHeight
        PicImg.Left = (Me.Width - Me.PicImg.Width) / 2


        PicImg.Top = lblMessageEndLavel

        Dim timer As Integer = LockMessager.GetMessageTimer()
        ' Seconds become milliseconds, so 5 becomes 5000.
        Timer1.Interval = timer * 1000
        Timer1.Start()

        Me.TopMost = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Close()
    End Sub

    Private Sub MaximunEndMsgForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If PicImg.Image IsNot Nothing Then
            PicImg.Image.Dispose()
        End If
    End Sub

End Class
