' Turns coded values into display text. A glucose reading becomes an H/L division, an H/L flag
' becomes Hi/Lo, and a mark division or chart send flag becomes a full or short name. Every method
' is Shared and independent, with no state kept between calls. Unmatched inputs fall back to an
' empty string, or, in two methods, to a run of twenty spaces.
Namespace ExSMBG
''' <summary>
''' 比較に関する共通処理等を提供するクラス
''' </summary>
''' <remarks></remarks>
Partial Friend Class Hinkai

    ''' <summary>
    ''' Classifies a reading by two closed ranges: 10 to 100 gives "L" and 120 to 600 gives "H".
    ''' Anything else gives an empty string, such as 110 (in the gap 101–119), 5 or 700.
    ''' </summary>
    Public Shared Function GetHLDiv(ByVal prmGlucose As Integer) As String
        If IsNothing(prmGlucose) Then
            Return ""

        ElseIf prmGlucose >= 10 AndAlso prmGlucose <= 100 Then
            Return "L"

        ElseIf prmGlucose >= 120 AndAlso prmGlucose <= 600 Then
            Return "H"
        Else
            Return ""

        End If

    End Function

    ''' <summary>
    ''' Matches case-sensitively, so "h", Nothing or any other flag yields an empty string.
    ''' GetHLName forwards here, so a change here affects both.
    ''' </summary>
    Public Shared Function GetHLFlgName(ByVal prmHlFlg As String) As String
        Dim Name As String = ""
        Select prmHlFlg
            Case "H"
                Name = "Hi"
            Case "L"
                Name = "Lo"
            Case Else
        End Select
        Return Name
    End Function

    ''' <summary>
    ''' 判定区分(H/L)の名称(GetHLFlgNameと同じ)
    ''' </summary>
    Public Shared Function GetHLName(ByVal prmHlFlg As String) As String
        Return GetHLFlgName(prmHlFlg)
    End Function

    ''' <summary>
    ''' マーク区分の名称
    ''' </summary>
    ''' <param name="prmDiv">マーク区分</param>
    ''' <param name="prmIsNormalName">True=通常も名称を返す、False=通常は空文字</param>
    Public Shared Function GetDivName(ByVal prmDiv As Structures.MarkDiv, ByVal prmIsNormalName As Boolean) As String
        ' Delete and SoftDel share the name "Delete". Normal yields "Normal" only when
        ' prmIsNormalName is True. Any unlisted division, such as TzChanged, yields an empty
        ' string.
        Dim Name As String = ""
        Select Case prmDiv
            Case Structures.MarkDiv.Normal
                If prmIsNormalName Then
                    Name = "Normal"
                End If
            Case Structures.MarkDiv.Control
                Name = "Control"
            Case Structures.MarkDiv.Delete, Structures.MarkDiv.SoftDel
                Name = "Delete"
            Case Structures.MarkDiv.TmpErr
                Name = "Temp. error"
            Case Structures.MarkDiv.AfterMeal
                Name = "After meal"
            Case Else
        End Select
        Return Name
    End Function

    Public Shared Function GetDivNameShort(ByVal prmDiv As Structures.MarkDiv) As String
        ' Starts as twenty spaces, so an unlisted division such as TzChanged returns that padding
        ' while Normal returns empty. Delete and SoftDel both give "Del".
        Dim Name As String = "                    "
        Select Case prmDiv
            Case Structures.MarkDiv.Normal
                Name = ""
            Case Structures.MarkDiv.Control
                Name = "Con"
            Case Structures.MarkDiv.Delete
                Name = "Del"
            Case Structures.MarkDiv.TmpErr
                Name = "Tmp"
            Case Structures.MarkDiv.AfterMeal
                Name = "Meal"
            Case Structures.MarkDiv.SoftDel
                Name = "Del"
            Case Else
        End Select
        Return Name
    End Function

    Public Shared Function GetHostSendFlgName(ByVal prmSendFlg As Structures.KarteSendDiv) As String
        ' Twenty spaces remain for an unlisted flag value. UnSend and Skip both read "Not sent",
        ' so the text cannot tell them apart.
        Dim Name As String = "                    "
        Select Case prmSendFlg
            Case Structures.KarteSendDiv.UnSend
                Name = "Not sent"
            Case Structures.KarteSendDiv.Sended
                Name = "It is already sent"
            Case Structures.KarteSendDiv.Unsend_Sended
                Name = "Dilayed sent"
            Case Structures.KarteSendDiv.UnTarget
                Name = "Not for sending process"
            Case Structures.KarteSendDiv.Skip
                Name = "Not sent"
            Case Else
        End Select
        Return Name
    End Function

    ''' <summary>
    ''' カルテ送信フラグの略称(一覧表示用)
    ''' </summary>
    Public Shared Function GetHostSendFlgShortName(ByVal prmSendFlg As Structures.KarteSendDiv) As String
        ' Unlike GetHostSendFlgName, an unlisted flag yields an empty string here.
        Dim Name As String = ""
        Select Case prmSendFlg
            Case Structures.KarteSendDiv.UnSend, Structures.KarteSendDiv.Skip
                Name = "Unsent"
            Case Structures.KarteSendDiv.Sended
                Name = "Sent"
            Case Structures.KarteSendDiv.Unsend_Sended
                Name = "Delayed"
            Case Structures.KarteSendDiv.UnTarget
                Name = "N/A"
            Case Else
        End Select
        Return Name
    End Function

End Class

End Namespace
