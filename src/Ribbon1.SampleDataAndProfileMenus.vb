' Ribbon click handlers that open the bundled sample-data workbook, add index sheets, and launch
' modal forms for company general info, master info, queries, day book and bill-wise transactions.
' Most form handlers follow one sequence: set a mode flag from the clicked button's Id, call
' TallyCrush and check CrushTally, save an unsaved active workbook into a per-user TemporaryFiles
' folder, show the form modally, then restore Excel's ScreenUpdating and DisplayAlerts and clear
' the flags. The flags TCAAT_Pro_SelectState and TCAAT_Audit_SelectState are shared state, set
' before a form opens and cleared after it closes. Each handler ends by starting Add_MixPanel on a
' background task with menu and group labels.
Imports System.IO
Imports Microsoft.Office.Tools.Ribbon
Imports [Excel] = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits RibbonBase

#Region "E_CAAT All Buttons"


    ''' <summary>
    ''' If the sample workbook is already open in Excel, its window is brought forward and the
    ''' handler returns at once, so no new copy is opened and Add_MixPanel is not started. The match
    ''' is by exact workbook name.
    ''' </summary>
    Private Sub Btn_TC_SampleData_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_TestData.Click
        For Each item As Microsoft.Office.Interop.Excel.Workbook In Globals.ThisAddIn.Application.Workbooks
            If item.Name = "TCAAT_Sample_Data.xlsx" Then
                Globals.ThisAddIn.Application.Windows("TCAAT_Sample_Data.xlsx").Activate()
                Exit Sub
            End If
        Next item

        ' Yes deletes the saved copy so the next block writes a fresh one from the embedded
        ' resource. No keeps whatever copy is on disk. Cancel leaves without opening anything and
        ' without starting Add_MixPanel.
        Try
            Dim result = MessageBox.Show("Do you want to open fresh test data or already used one. " + vbCrLf + " Click ""Yes"" to load fresh test data." + vbCrLf + " Click ""No"" to load saved test data.", "eCAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
            If result = DialogResult.Yes Then
                If IO.File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx") Then
                    IO.File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx")
                End If
            ElseIf result = DialogResult.No Then
            ElseIf result = DialogResult.Cancel Then
                Exit Sub
            End If

            ' Runs after the Yes/No choice: it rewrites the file after Yes, and also after No when
            ' no saved copy exists yet, so No still opens a workbook on first use.
            If File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx") Then
                ' Do nothing
            Else
                SavefromResources(pfFolderPath + "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx", My.Resources.TCAAT_Sample_Data)
            End If

            ' The existence check is repeated because SavefromResources may not have produced the
            ' file; in that case nothing is opened and the empty Catch ends the block with no
            ' message.
            If Not File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx") Then
            Else
                Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath + "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx")
            End If
        Catch ex As Exception
        End Try

        ' Task.Run is not awaited, so this Try only covers starting the task; an exception thrown
        ' inside Add_MixPanel stays in the task and does not reach this Catch.
        Try
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_TestData.Label, Grp_TCAAT_ExportFromTally.Label, ""))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the form handlers, this one does not call TallyCrush, save the workbook or touch
    ''' Excel settings before eCAAT_IndexSheets.
    ''' </summary>
    Private Sub Btn_TCAAT_IndexSheet_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_IndexSheet.Click
        ' ADD ECAAT INDEX SHEET IN EXCEL WORKBOOK
        eCAAT_IndexSheets()

        Try
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_IndexSheet.Label, Grp_TCAAT_ExportFromTally.Label, ""))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The button's Id picks which mode flag is raised; for any other Id both flags stay as they
    ''' were. The flags remain set while the modal form is open and are cleared once it closes.
    ''' </summary>
    Private Sub Mnu_tCAAT_CompanyGeneralInfo_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_tCAAT_CompanyGeneralInfo.Click
        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)
        If clickedButton.Id = "Mnu_TCAATPro_GeneralInfo" Then
            TCAAT_Pro_SelectState = True
        ElseIf clickedButton.Id = "Mnu_TA_GeneralInfo" Then
            TCAAT_Audit_SelectState = True
        End If

        ' Screen updating and alerts are switched off before the work and switched back on after
        ' the outer Try, so they are restored even when the Try ends early with an exception.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        Try

            ' Only when CrushTally is not "Yes" after TallyCrush runs does the handler go on to
            ' save the workbook and open the form.
            TallyCrush()
            If CrushTally = "Yes" Then
            Else

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                    ' An unsaved workbook's FullName is a bare name such as "Book1" with no
                    ' backslash or forward slash. Only such workbooks are saved first, so the dialog always works
                    ' on a workbook that has a file path.
                    If path.Contains("\") Or path.Contains("/") Then
                    Else
                        ' Example: "Book1" on 5 Jan 2024 at 14:07:23.342 becomes
                        ' "Book1_20240105_140723_342.xlsx".
                        Dim wbName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name + "_" + Now.ToString("yyyyMMdd_HHmmss_fff")
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" + Environment.UserName + "\TemporaryFiles\" + wbName + ".xlsx", FileFormat:=Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                    End If

                Catch ex As Exception
                End Try

                ' ShowDialog blocks until the form closes, which is why the restore of Excel
                ' settings and the flag reset below run only after the user has finished with the
                ' form.
                Dim f As New Frm_GeneralInfo
                f.ShowDialog()
            End If

        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False

        Try
            Task.Run(Function() Add_MixPanel(Mnu_tCAAT_CompanyGeneralInfo.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_TallyMaster.Label))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same sequence as the general-info handler, but ScreenUpdating is not switched off first; it
    ''' is still set back to True at the end.
    ''' </summary>
    Private Sub Mnu_tCAAT_CompanyMasterInfo_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_MasterInfo.Click
        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)
        If clickedButton.Id = "Mnu_TCAATPro_MasterInfo" Then
            TCAAT_Pro_SelectState = True
        ElseIf clickedButton.Id = "Mnu_TA_MasterInfo" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else

                ' The save has its own Try, so a failed SaveAs, such as a missing TemporaryFiles
                ' folder, is swallowed and the form still opens.
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                    If path.Contains("\") Or path.Contains("/") Then
                    Else
                        Dim wbName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name + "_" + Now.ToString("yyyyMMdd_HHmmss_fff")
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" + Environment.UserName + "\TemporaryFiles\" + wbName + ".xlsx", FileFormat:=Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                    End If

                Catch ex As Exception
                End Try


                Dim f As New Frm_MasterInfo
                f.ShowDialog()
            End If
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False

        Try
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_MasterInfo.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_TallyMaster.Label))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' No mode flags are set or cleared here; the rest follows the shared save-then-show sequence.
    ''' </summary>
    Private Sub Mnu_tCAAT_Document_Queries_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Queries.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                    If path.Contains("\") Or path.Contains("/") Then
                    Else
                        Dim wbName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name + "_" + Now.ToString("yyyyMMdd_HHmmss_fff")
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" + Environment.UserName + "\TemporaryFiles\" + wbName + ".xlsx", FileFormat:=Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                    End If
                Catch ex As Exception
                End Try

                Dim f As New Frm_Queries
                f.ShowDialog()
            End If
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_Queries.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_TallyMaster.Label))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Besides the mode flags, both AllGSTTrans flags are cleared before the form opens, so each
    ''' day-book session starts with them False.
    ''' </summary>
    Private Sub Mnu_tCAAT_TestDayBook_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_DBTransactions.Click
        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)
        If clickedButton.Id = "Mnu_TCAATPro_DBTransactions" Then
            TCAAT_Pro_SelectState = True
        ElseIf clickedButton.Id = "Mnu_TA_DayBook" Then
            TCAAT_Audit_SelectState = True
        End If

        AllGSTTrans_User = False
        AllGSTTrans_Custom = False

        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else

                Try
                    ' DisplayAlerts is not switched off before this SaveAs, unlike the other
                    ' handlers, so Excel prompts may appear during the save.
                    Dim path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                    If path.Contains("\") Or path.Contains("/") Then
                    Else
                        ' This handler uses a fixed "DayBook_" prefix instead of the workbook's
                        ' own name, so the temporary file is named like "DayBook_20240105_140723_342.xlsx".
                        Dim wbName As String = "DayBook_" + Now.ToString("yyyyMMdd_HHmmss_fff")
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" + Environment.UserName + "\TemporaryFiles\" + wbName + ".xlsx", FileFormat:=Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                    End If

                Catch ex As Exception
                End Try

                Dim f As New DayBook_Ledger
                f.ShowDialog()
            End If

        Catch ex As Exception
        End Try

        ' EndProgressBar runs after the form closes and also when CrushTally is "Yes" or an
        ' exception ended the Try.
        EndProgressBar()

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False

        Try
            ' The menu label is given a "DayBook - " prefix and the accounting menu label is sent
            ' as the third argument instead of the master menu label.
            Task.Run(Function() Add_MixPanel("DayBook - " & Mnu_TCAAT_DBTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Only the Pro flag can be set here; TCAAT_Audit_SelectState is neither set nor cleared by
    ''' this handler.
    ''' </summary>
    Private Sub Mnu_BillWiseTrans_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_BillWiseTransactions.Click
        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)
        If clickedButton.Id = "Mnu_TCAATPro_BillWiseTransactions" Then
            TCAAT_Pro_SelectState = True
        End If

        AllGSTTrans_User = False
        AllGSTTrans_Custom = False

        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                    If path.Contains("\") Or path.Contains("/") Then
                    Else
                        Dim wbName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name + "_" + Now.ToString("yyyyMMdd_HHmmss_fff")
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" + Environment.UserName + "\TemporaryFiles\" + wbName + ".xlsx", FileFormat:=Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                    End If

                Catch ex As Exception
                End Try

                Dim f As New Frm_BillWiseTrans
                f.ShowDialog()
            End If
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        TCAAT_Pro_SelectState = False

        Try
            ' This handler sends the same "DayBook - " prefix as the day-book handler, in front of
            ' the bill-wise menu label.
            Task.Run(Function() Add_MixPanel("DayBook - " & Mnu_TCAAT_BillWiseTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
