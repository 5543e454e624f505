Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Private Sub Mnu_tCAAT_Payroll_PTTransaction_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_PayrollTransaction.Click


        Try

            TallyCrush()
            If CrushTally = "Yes" Then
            Else

                Try
                    ' Alerts are off so SaveAs does not prompt, for example on overwrite.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim FullName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    ' An unsaved workbook's FullName is only its name, with no folder, so a
                    ' backslash or forward slash means it is already on disk and is left alone.
                    If (FullName.Contains("\") Or FullName.Contains("/")) = True Then
                    Else
                        ' Date and time down to the millisecond are appended so repeated saves in
                        ' the same temporary folder do not clash.
                        Dim ActiveWBName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")

                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & ActiveWBName & ".xlsx", FileFormat:=XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)


                    End If

                Catch ex As Exception
                End Try


                Dim Frm_PayRoll_Transaction As New Frm_PayRoll_Transactions
                Frm_PayRoll_Transaction.ShowDialog()


            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        ' Reached whether or not the steps above failed, so Excel always gets screen updating and
        ' alerts back.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Not awaited, so analytics never delays the ribbon click.
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_PayrollTransaction.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Payroll.Label))

        Catch ex As Exception

        End Try

    End Sub

End Class
