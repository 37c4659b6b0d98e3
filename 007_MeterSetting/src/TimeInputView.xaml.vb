' Runs a keypad dialog that builds an HH:mm time one digit at a time in four text cells.
' ForcusCell holds the cell the next digit goes to. Digit buttons check the digit against that
' cell's allowed range, write it, turn leftover placeholder cells into 0 and move focus on in a
' cycle, while the back button steps the other way. When the minute ones digit is locked it stays
' 0 and the cycle skips it. OK puts the digits into Result with DialogResult True, and Clear
' returns True with "--:--".
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Threading

Public Class TimeInputView
    ''' <summary>
    ''' Set only by OK (four cells joined with a colon, e.g. 1,4,3,5 gives "14:35") or by Clear.
    ''' </summary>
    Public Result As String
    ''' <summary>
    ''' Cell that receives the next keypad digit; focus changes go through SetTargetText to keep it
    ''' in step with keyboard focus.
    ''' </summary>
    Private ForcusCell As TextBox
    Private DispStoryBord As Storyboard
    Private FadeAwayBoard As Storyboard
    ''' <summary>
    ''' True means the minute ones digit is locked to 0 and skipped by focus movement.
    ''' </summary>
    Private unInputOneMinut As Boolean

    Public Sub New(Optional ByVal PrmunInputOneMinut As Boolean = False)
        InitializeComponent()

    
        ' Fade-in of grdMain's opacity over 0.1 s, started on Loaded; FillBehavior.Stop releases
        ' the animated value at the end, so opacity returns to its own set value.
        Dim animation1 = New DoubleAnimation()
        animation1.From = 0
        animation1.To = 1
        animation1.Duration = New Duration(TimeSpan.FromSeconds(0.1))
        animation1.AutoReverse = False
        animation1.FillBehavior = FillBehavior.Stop

        DispStoryBord = New Storyboard()
        DispStoryBord.Children.Add(animation1)

        Storyboard.SetTargetName(animation1, grdMain.Name)
        Storyboard.SetTargetProperty(animation1, New PropertyPath("Opacity"))

        ' Matching fade-out; its Completed event closes the window through FadeAway.
        Dim animation2 = New DoubleAnimation()
        animation2.From = 1
        animation2.To = 0
        animation2.Duration = New Duration(TimeSpan.FromSeconds(0.1))
        animation2.AutoReverse = False
        animation2.FillBehavior = FillBehavior.Stop

        FadeAwayBoard = New Storyboard()
        FadeAwayBoard.Children.Add(animation2)
        Storyboard.SetTargetName(animation2, grdMain.Name)
        Storyboard.SetTargetProperty(animation2, New PropertyPath("Opacity"))

        AddHandler FadeAwayBoard.Completed, AddressOf FadeAway
        ' Inverted: with the default False argument the field becomes True, locking the minute
        ' ones digit; passing True allows any minute.
        unInputOneMinut = Not PrmunInputOneMinut
    End Sub


    ''' <summary>
    ''' Like BtnCancel, closes without setting DialogResult, so ShowDialog returns False.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
        Me.Close()
    End Sub


    Private Sub FadeAway()
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        Result = Me.txtHour1.Text & Me.txtHour2.Text & ":" & Me.txtMin1.Text & Me.txtMin2.Text
        Me.DialogResult = True
        Me.Close()

    End Sub

    Private Sub Button3_Click(sender As Object, e As RoutedEventArgs) Handles Button3.Click

        ' HH and mm always give two digits, e.g. 09:47 gives 0,9,4,7, and with the lock the last
        ' becomes 0, giving 09:40.
        Dim tCurTime As DateTime = Now

        Me.txtHour1.Text = tCurTime.ToString("HH").Substring(0, 1)
        Me.txtHour2.Text = tCurTime.ToString("HH").Substring(1, 1)
        Me.txtMin1.Text = tCurTime.ToString("mm").Substring(0, 1)

        If unInputOneMinut Then
            Me.txtMin2.Text = "0"
        Else
            Me.txtMin2.Text = tCurTime.ToString("mm").Substring(1, 1)
        End If
        ' Puts focus back on the cell that was current before the button press.
        SetTargetText(ForcusCell)
    End Sub

    Private Sub SetTargetText(ByVal prmText As TextBox)
        prmText.Focus()
        ForcusCell = prmText
    End Sub

    Private Sub TimeInput_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If unInputOneMinut Then
            ' Gray marks the locked minute ones cell.
            txtMin2.Foreground = Brushes.White
            txtMin2.Background = Brushes.Gray
        End If
        SetTargetText(txtHour1)
        ' Begin(Me) resolves grdMain by name in this window's name scope.
        DispStoryBord.Begin(Me)

    End Sub

    Private Sub NumberButton_Click(sender As Object, e As RoutedEventArgs) Handles Btn1.Click, Btn2.Click, Btn3.Click, Btn4.Click, Btn5.Click, Btn6.Click, Btn7.Click, Btn8.Click, Btn9.Click, Btn0.Click
        ' sender is late bound and its Content is the digit text; a digit out of range is ignored
        ' and focus stays put.
        If CheckInputValue(sender.content) = False Then
            Return
        End If

        ForcusCell.Text = sender.content
        SetInitInputText()

        MoveFoucus()
    End Sub

    ''' <summary>
    ''' After any digit, each "-" placeholder becomes 0, and an hour above 23 is clamped: e.g. 17
    ''' with the tens changed to 2 reads 27, so the ones resets to 0, giving 20.
    ''' </summary>
    Private Sub SetInitInputText()
        If txtHour1.Text = "-" Then
            txtHour1.Text = "0"
        End If
        If txtHour2.Text = "-" Then
            txtHour2.Text = "0"
        End If

        If txtHour1.Text = "2" And txtHour2.Text > "3" Then
            txtHour2.Text = "0"
        End If

        If txtMin1.Text = "-" Then
            txtMin1.Text = "0"
        End If

        If txtMin2.Text = "-" Then
            txtMin2.Text = "0"
        End If
    End Sub


    ''' <summary>
    ''' Cycles Hour1, Hour2, Min1, Min2, back to Hour1, skipping Min2 when locked, so entry wraps
    ''' round instead of stopping.
    ''' </summary>
    Private Sub MoveFoucus()
        If ForcusCell Is txtHour1 Then
            SetTargetText(txtHour2)
            Return
        End If

        If ForcusCell Is txtHour2 Then
            SetTargetText(txtMin1)
            Return
        End If

        If ForcusCell Is txtMin1 Then
            If unInputOneMinut Then
                SetTargetText(txtHour1)
                Return
            Else
                SetTargetText(txtMin2)
                Return
            End If
        End If

        If ForcusCell Is txtMin2 Then
            SetTargetText(txtHour1)
            Return
        End If
    End Sub


    ''' <summary>
    ''' Reverse of MoveFoucus, wrapping from Hour1 to the last editable cell.
    ''' </summary>
    Private Sub BackFoucus() Handles BtnBack.Click
        If ForcusCell Is txtHour1 Then
            If unInputOneMinut Then
                SetTargetText(txtMin1)
                Return
            Else
                SetTargetText(txtMin2)
                Return
            End If
        End If

        If ForcusCell Is txtHour2 Then
            SetTargetText(txtHour1)
            Return
        End If

        If ForcusCell Is txtMin1 Then
            SetTargetText(txtHour2)
            Return
        End If

        If ForcusCell Is txtMin2 Then
            SetTargetText(txtMin1)
            Return
        End If

    End Sub


    ''' <summary>
    ''' Reads an "HH:mm" string by position (0, 1, 3, 4); it needs five characters, or four when the
    ''' lock ignores position 4.
    ''' </summary>
    Public Sub SetInitTimeValue(ByVal prmTimeString As String)

        txtHour1.Text = prmTimeString.Substring(0, 1)
        txtHour2.Text = prmTimeString.Substring(1, 1)
        txtMin1.Text = prmTimeString.Substring(3, 1)
        If unInputOneMinut Then
            txtMin2.Text = "0"
        Else
            txtMin2.Text = prmTimeString.Substring(4, 1)
        End If
    End Sub

    ''' <summary>
    ''' Allowed digits: hour tens 0-2, hour ones 0-3 after a 2 and otherwise 0-9, minute tens 0-5,
    ''' minute ones 0-9; with no matching cell it returns False.
    ''' </summary>
    Private Function CheckInputValue(ByVal prmValue As String) As Boolean

        If ForcusCell Is txtHour1 Then
            If CDbl(prmValue) <= 2 And CDbl(prmValue) >= 0 Then
                Return True
            End If
        End If

        If ForcusCell Is txtHour2 Then
            If txtHour1.Text = "2" Then
                If CDbl(prmValue) <= 3 And CDbl(prmValue) >= 0 Then
                    Return True
                End If
            Else
                If CDbl(prmValue) <= 9 And CDbl(prmValue) >= 0 Then
                    Return True
                End If
            End If
        End If

        If ForcusCell Is txtMin1 Then
            If CDbl(prmValue) <= 5 And CDbl(prmValue) >= 0 Then
                Return True
            End If

        End If

        If ForcusCell Is txtMin2 Then
            If CDbl(prmValue) <= 9 And CDbl(prmValue) >= 0 Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Tapping a cell directly makes it the digit target.
    ''' </summary>
    Private Sub TimeValue_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtHour1.GotFocus, txtHour2.GotFocus, txtMin1.GotFocus, txtMin2.GotFocus
        SetTargetText(sender)
    End Sub

    Private Sub BtnClear_Click(sender As Object, e As RoutedEventArgs) Handles BtnClear.Click
        ' Clear also reports True, so callers can tell it from OK only by Result.
        Result = "--:--"
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        ' Result keeps whatever value it had before.
        Me.Close()

    End Sub
End Class
