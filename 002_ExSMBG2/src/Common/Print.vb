Imports System.Drawing.Printing

Namespace Common
''' <summary>
''' Looks up the default printer name through a new PrintDocument, whose settings start on the
''' system default printer. It returns "" when no printers are installed.
''' </summary>
Public Class Print

    ''' <summary>
    ''' プリンタ名称を取得する
    ''' </summary>
    ''' <returns>プリンタ名</returns>
    ''' <remarks></remarks>
    Public Shared Function GetInitPrinterName() As String

        Dim prmPrinterName = ""
        Dim objPrintDoc As PrintDocument

        Try

            If PrinterSettings.InstalledPrinters.Count = 0 Then

                Return prmPrinterName

            Else
                ' プリンター設定オブジェクト
                objPrintDoc = New PrintDocument

                prmPrinterName = objPrintDoc.PrinterSettings.PrinterName

            End If

            Return prmPrinterName

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
End Namespace
