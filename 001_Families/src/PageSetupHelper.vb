Imports TXTextControl
Imports System.Globalization

Public Class PageSetupHelper

    ''' <summary>
    ''' Copies the control's page size and margins into a PageSetupDialog and writes them back only
    ''' when the user confirms with OK.
    ''' </summary>
    <CLSCompliant(False)> _
    Sub ShowPageSetup(ByVal tx As TextControl)

        ' Orientation is inferred from the shape alone: a page wider than it is tall counts as
        ' landscape.
        Dim Landscape As Boolean = (tx.PageSize.Width > tx.PageSize.Height)
        Dim PageSetupDialog As New PageSetupDialog

        Try
            PageSetupDialog.PageSettings = New Printing.PageSettings
            ' GetPaperSize returns Nothing when no printer paper size matches exactly, so the
            ' dialog then starts without a preset size.
            PageSetupDialog.PageSettings.PaperSize = GetPaperSize(tx.PageSize, Landscape)
            PageSetupDialog.PageSettings.Landscape = Landscape

            ' In metric regions each margin is multiplied by 2.54 and rounded by CInt, for example
            ' 100 becomes 254.
            If RegionInfo.CurrentRegion.IsMetric = True Then
                PageSetupDialog.PageSettings.Margins = New Printing.Margins( _
                        CInt(tx.PageMargins.Left * 2.54), CInt(tx.PageMargins.Right * 2.54), _
                        CInt(tx.PageMargins.Top * 2.54), CInt(tx.PageMargins.Bottom * 2.54))
            Else
                PageSetupDialog.PageSettings.Margins = New Printing.Margins( _
                        tx.PageMargins.Left, tx.PageMargins.Right, tx.PageMargins.Top, tx.PageMargins.Bottom)
            End If

            If PageSetupDialog.ShowDialog() = DialogResult.OK Then
                Landscape = PageSetupDialog.PageSettings.Landscape
                If Landscape Then
                    ' PaperSize is always portrait, so for landscape the height goes into the
                    ' width and the page stays wider than tall.
                    tx.PageSize = New Size(PageSetupDialog.PageSettings.PaperSize.Height, PageSetupDialog.PageSettings.PaperSize.Width)
                Else
                    tx.PageSize = New Size(PageSetupDialog.PageSettings.PaperSize.Width, PageSetupDialog.PageSettings.PaperSize.Height)
                End If
                ' Printing.Margins was built as Left, Right, Top, Bottom, but the values here are
                ' passed as Left, Top, Right, Bottom; keep each call in its own order.
                tx.PageMargins = New PageMargins(PageSetupDialog.PageSettings.Margins.Left, PageSetupDialog.PageSettings.Margins.Top, _
                            PageSetupDialog.PageSettings.Margins.Right, PageSetupDialog.PageSettings.Margins.Bottom)
            End If

        Catch ex As Exception
            MsgBox("Fehler in Funktion DoPageSetup.")
        End Try
    End Sub
    ''' <summary>
    ''' Swaps landscape dimensions back to portrait and looks for an exact match in the default
    ''' printer's paper list.
    ''' </summary>
    Private Function GetPaperSize(ByVal s As Size, ByVal Landscape As Boolean) As Printing.PaperSize
        Dim PrintDocument As New Printing.PrintDocument
        If Landscape Then s = New Size(s.Height, s.Width)
        For Each ps As Printing.PaperSize In PrintDocument.PrinterSettings.PaperSizes
            ' Abs(...) = 0 is an exact equality test, and And evaluates both comparisons every
            ' time.
            If Math.Abs(ps.Height - s.Height) = 0 And Math.Abs(ps.Width - s.Width) = 0 Then
                Return ps
            End If
        Next
        Return Nothing
    End Function


End Class
