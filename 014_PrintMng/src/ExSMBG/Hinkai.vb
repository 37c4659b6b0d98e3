Namespace ExSMBG
''' <summary>
''' 比較に関する共通処理等を提供するクラス
''' </summary>
''' <remarks></remarks>
Friend Class Hinkai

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
    ''' Gives the same "Hi" and "Lo" labels as HI_LOW_FLG_HIGH_STRING and HI_LOW_FLG_LOW_STRING. Any
    ''' other flag, including Nothing, gives an empty string.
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
    ''' Delete and SoftDel both show as "Del", and Normal shows as empty. Any other value, such as
    ''' TzChanged, returns the initial string of 20 spaces.
    ''' </summary>
    Public Shared Function GetDivNameShort(ByVal prmDiv As PrintMng.Structures.MarkDiv) As String
        Dim Name As String = "                    "
        Select Case prmDiv
            Case PrintMng.Structures.MarkDiv.Normal
                Name = ""
            Case PrintMng.Structures.MarkDiv.Control
                Name = "Con"
            Case PrintMng.Structures.MarkDiv.Delete
                Name = "Del"
            Case PrintMng.Structures.MarkDiv.TmpErr
                Name = "Tmp"
            Case PrintMng.Structures.MarkDiv.AfterMeal
                Name = "Meal"
            Case PrintMng.Structures.MarkDiv.SoftDel
                Name = "Del"
            Case Else
        End Select
        Return Name
    End Function

    ''' <summary>
    ''' UnSend and Skip share the label "Not sent". An unlisted value returns 20 spaces.
    ''' </summary>
    Public Shared Function GetHostSendFlgName(ByVal prmSendFlg As PrintMng.Structures.KarteSendDiv) As String
        Dim Name As String = "                    "
        Select Case prmSendFlg
            Case PrintMng.Structures.KarteSendDiv.UnSend
                Name = "Not sent"
            Case PrintMng.Structures.KarteSendDiv.Sended
                Name = "It is already sent"
            Case PrintMng.Structures.KarteSendDiv.Unsend_Sended
                Name = "Dilayed sent"
            Case PrintMng.Structures.KarteSendDiv.UnTarget
                Name = "Not for sending process"
            Case PrintMng.Structures.KarteSendDiv.Skip
                Name = "Not sent"
            Case Else
        End Select
        Return Name
    End Function

End Class

End Namespace
