Option Strict On
Option Explicit On 

Imports TXTextControl
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class PageSetup
    ''' <summary>
    ''' Loads tx's page size, orientation and margins into a PageSetupDialog, and copies the chosen
    ''' values back to tx only when the user presses OK.
    ''' </summary>
    <CLSCompliant(False)> Sub ShowDialog(ByVal tx As TXTextControl.TextControl)
        ' A page counts as landscape only when its width exceeds its height, so a square page
        ' counts as portrait.
        Dim bLandscape As Boolean = tx.PageSize.Width > tx.PageSize.Height
        Dim TXPageSetup As PageSetupDialog = New PageSetupDialog()

        Try
            TXPageSetup.PageSettings = New PageSettings()
            ' Gets Nothing when no paper size of the printer matches the page exactly.
            TXPageSetup.PageSettings.PaperSize = GetTxPaperSize(tx.PageSize, bLandscape)
            TXPageSetup.PageSettings.Landscape = bLandscape
            ' The dialog shows the margins in the region's unit and returns them in hundredths of an inch.
            TXPageSetup.EnableMetric = True
            ' CInt rounds each margin to a whole number, and Margins takes them as left, right,
            ' top, bottom.
            TXPageSetup.PageSettings.Margins = _
               New Margins(CInt(tx.PageMargins.Left), CInt(tx.PageMargins.Right), _
                           CInt(tx.PageMargins.Top), CInt((tx.PageMargins.Bottom)))

            If TXPageSetup.ShowDialog() = DialogResult.OK Then
                bLandscape = TXPageSetup.PageSettings.Landscape
                ' In landscape the paper's height becomes the page width, which reverses the swap
                ' in GetTxPaperSize.
                If bLandscape Then
                    tx.PageSize = New Size(TXPageSetup.PageSettings.PaperSize.Height, _
                                           TXPageSetup.PageSettings.PaperSize.Width)
                Else
                    tx.PageSize = New Size(TXPageSetup.PageSettings.PaperSize.Width, _
                                           TXPageSetup.PageSettings.PaperSize.Height)
                End If
                tx.PageMargins = New PageMargins(TXPageSetup.PageSettings.Margins.Left, _
                                                 TXPageSetup.PageSettings.Margins.Top, _
                                                 TXPageSetup.PageSettings.Margins.Right, _
                                                 TXPageSetup.PageSettings.Margins.Bottom)
            End If

        Catch ex As Exception
            ' Any exception, including one from assigning to tx, ends here with a message and does
            ' not reach the caller.
            MsgBox("Error setting page size or margins.")
            Exit Sub
        End Try
    End Sub

    Private Function GetTxPaperSize(ByVal DocSize As Size, ByVal Landscape As Boolean) As Printing.PaperSize

        Dim PD As New PrintDocument


        If Landscape Then
            ' Turns a landscape size upright before matching, so 1100 by 850 becomes 850 by 1100
            ' and matches a paper size 850 wide and 1100 high on the new PrintDocument's printer.
            DocSize = New Size(DocSize.Height, DocSize.Width)
        End If
        For Each ps As PaperSize In PD.PrinterSettings.PaperSizes
            If (Math.Abs(ps.Height - DocSize.Height) = 0) And _
               (Math.Abs(ps.Width - DocSize.Width) = 0) Then
                Return ps
            End If
        Next
        Return Nothing
    End Function
End Class
