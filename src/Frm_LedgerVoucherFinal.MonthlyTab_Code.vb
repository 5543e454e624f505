' Turns the choices made on this form into monthly ledger voucher sheets in the open Excel
' workbook. The checked items of the group, ledger and containing lists are appended to the shared
' lists GrpSel, LedSel and ConSel, and the modal month dialog then sets the shared string flags
' that decide which month routines run. After each month routine, the follow-on calls reach the
' sheet only through Excel's active sheet, so the order of calls inside a month block matters.
' Shared fields such as RequestXML, Opt_Monthly, ActShtName and WorksheetName are set here for the
' routines this method calls, and the workbook is saved after every month and once more at the
' end.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlPageBreak
Imports Microsoft.Office.Interop.Excel.XlFileFormat
Imports Microsoft.Office.Interop.Excel.XlPivotTableVersionList
Imports Microsoft.Office.Interop.Excel.XlPivotFieldDataType
Imports Microsoft.Office.Interop.Excel.XlPivotFieldOrientation
Imports Microsoft.Office.Interop.Excel.XlConsolidationFunction
Imports Microsoft.Office.Interop.Excel.XlRowCol
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Math
Imports System.Linq
Imports Word = Microsoft.Office.Interop.Word
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32.TaskScheduler
Imports WinCAAT_TB
Imports WinCAAT_Module
Imports WinCAAT_Ribbon
Imports System.Data.SqlClient
Imports System.Data
Imports Microsoft.SqlServer
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one ledger voucher sheet for each month chosen in Frm_DB_Monthly. The method first
    ''' checks the financial year and the group or ledger selections, then runs the same steps for
    ''' each month. It can then merge and sort the months, removes Sheet1, optionally adds an index
    ''' sheet, and saves the workbook.
    ''' </summary>
    Private Sub MonthlyTab_Code()
        ' Alerts and screen updating are switched back on at the end of the method, and earlier
        ' when parent or primary group columns are added.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' With screen updating off, Excel does not redraw while each month sheet is filled,
        ' trimmed and filtered.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim QrySht_name As String = Nothing
        ' RequestXML is a shared field and is set to Nothing before any month routine runs, so a
        ' run never begins with the value a previous run left in it.
        RequestXML = Nothing
        ' Opt_Monthly is a shared field fixed to "Ledger Vouchers" here, so it holds that text
        ' whenever the month routines below are called from this method.
        Opt_Monthly = "Ledger Vouchers"
        ' This bar is ended on each validation exit below, and again after each month's own
        ' progress display.
        STartProgressBar()
        ' Only an empty box is rejected; a value made only of spaces passes this check.
        If (Txt_FinYear.Text = "") Then
            ' Each validation exit ends the progress bar before it shows the message, so the bar
            ' started above does not stay up after the method returns.
            EndProgressBar()
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' This exit comes before any list is filled or the month dialog is shown, so the
            ' workbook has not been changed yet.
            Exit Sub
        Else
            ' Checked groups are appended to GrpSel. The list is not cleared here, so any entries
            ' it already holds stay in it.
            For i = 0 To Chk_Grpledger2.Items.Count - 1
                ' GetItemChecked reads the item's check box only; whether the item is also
                ' highlighted, as Cbo_LedgerName2 makes it, does not matter here.
                If Chk_Grpledger2.GetItemChecked(i) = True Then
                    ' The item's text is stored, not its index, and a name that appears twice in
                    ' the list and is checked twice is added twice.
                    GrpSel.Add(Chk_Grpledger2.Items(i).ToString)
                End If
            Next
            ' In group mode at least one group must be checked. Ledger mode is checked the same
            ' way below.
            If Rb_Group2.Checked = True And GrpSel.Count = 0 Then
                ' Example: with Rb_Group2 checked, no group ticked and GrpSel empty beforehand,
                ' Count is 0 and the run stops here before the month dialog opens.
                EndProgressBar()
                ' The same wording is used for the group check and for the ledger check below.
                MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' LedSel is filled whatever mode is chosen, so ledgers ticked earlier are still
                ' collected when group or containing mode is active.
                For i = 0 To Chk_SelectLedger2.Items.Count - 1
                    If Chk_SelectLedger2.GetItemChecked(i) = True Then
                        ' Like GrpSel, LedSel is only appended to and is not cleared first.
                        LedSel.Add(Chk_SelectLedger2.Items(i).ToString)
                    End If
                Next
                ' VB's And evaluates both sides; with Rb_Ledger2 checked and three ledgers ticked,
                ' Count is 3 and the run goes on.
                If Rb_Ledger2.Checked = True And LedSel.Count = 0 Then
                    EndProgressBar()
                    MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    ' No minimum applies to the containing list, so ConSel may be left with
                    ' nothing added.
                    For i = 0 To Chk_Containing2.Items.Count - 1
                        ' Items ticked in Chk_Containing2 are collected even when Rb_Containing2
                        ' is not the chosen option.
                        If Chk_Containing2.GetItemChecked(i) = True Then
                            ConSel.Add(Chk_Containing2.Items(i).ToString)
                        End If
                    Next

                    ' Only the dialog is inside this Try, so an error there cannot skip the list
                    ' filling done above.
                    Try
                        ' Mon_Cancel and the month flags are read only after this dialog closes.
                        ' An exception from the dialog is ignored, and the run goes on with
                        ' whatever values those flags hold.
                        Dim frm As New Frm_DB_Monthly
                        ' ShowDialog blocks until the month dialog closes, so the flags tested
                        ' below are the ones it leaves set.
                        frm.ShowDialog()
                    Catch ex As Exception

                    End Try

                    ' The Mon_Cancel test is case-sensitive, so only the exact text "Yes" cancels
                    ' the run.
                    Try
                        ' Cancelling closes this form and ends the method without building any
                        ' month.
                        If Mon_Cancel = "Yes" Then
                            ' The progress bar is ended before the form closes, so it is not left
                            ' up after a cancel.
                            EndProgressBar()
                            ' Close does not stop this method, which is why Exit Sub follows it.
                            Me.Close()
                            Exit Sub
                        End If
                    Catch ex As Exception
                    End Try

                    '------------------------------------------------------------   April  -----------------------------------------------------------------------------------
                    Try
                        ' Months run in financial-year order, April through March. Each month sits
                        ' in its own Try, so a failure ends only that month's steps and the next
                        ' selected month still runs. Only the exact, case-sensitive string "Yes"
                        ' selects a month.
                        If Mon_Apr = "Yes" Then
                            ' Each month opens with its own start routine and closes with
                            ' EndProgressBar, either after its save or in its Catch.
                            StartAprProgress()

                            ' Every step after this works on the active sheet, so this call has to
                            ' leave the month's new sheet active.
                            Month_April()

                            ' These two steps run before the parent and primary group columns are
                            ' added, so they see the sheet as Month_April left it.
                            Narration_Format()
                            ' Del_EmpCol runs after Narration_Format, so it works on the sheet as
                            ' the narration step left it.
                            Del_EmpCol()
                            Try
                                ' VB's Or evaluates all four boxes; if all four are clear, the
                                ' step is skipped and alerts and screen updating keep their
                                ' current values.
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    ' Once any month adds parent or primary group columns, alerts
                                    ' and screen updating stay on for every later month until the
                                    ' end of the method.
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    ' With screen updating on, this and every later step is
                                    ' redrawn in Excel as it runs.
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ' Recorded just before the call, while the month sheet is
                                    ' still the active one.
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    ' An exception from this call is swallowed by the Catch below,
                                    ' and the month goes on to the name, narration and filter
                                    ' steps.
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                ' Selecting A1 first puts the cursor at the top of the active
                                ' sheet before its name is read and the later steps run.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                ' Read after the parent and primary group step, so this names
                                ' whatever sheet is active at this point.
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                ' When this box is clear, WorksheetName is still set, but
                                ' Load_CorrespondingLedgerName is not called for this month.
                                If Chk_Columnar1.Checked = True Then
                                    ' If this call throws, the outer Catch also skips the
                                    ' narration step below for this month.
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    ' The narration column is kept only when the box is checked.
                                    ' Otherwise it is deleted, and a failure in that deletion is
                                    ' ignored without affecting the filter and freeze steps.
                                    If Chk_DisplayNarration1.Checked = True Then

                                    Else
                                        ' Delete_NarrationCol runs after
                                        ' Load_CorrespondingLedgerName, so any columns that call
                                        ' adds are already in place when the narration column is
                                        ' removed.
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception
                                End Try


                            Catch ex As Exception

                            End Try
                            Try
                                ' A failed filter is ignored, and freezing the header row still
                                ' runs.
                                GlobalVariable1.Add_Filter()
                                ' Range with no sheet given refers to the active sheet, so this
                                ' selects A1 on the sheet just filtered.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            ' FreezeHeaderRow has no Try of its own. If it throws, the month-level
                            ' Catch skips the Save that follows, ends the progress bar and reports
                            ' the failure, and the next month still runs.
                            GlobalVariable1.FreezeHeaderRow()
                            ' Saving after each month keeps the months already built on disk, even
                            ' if a later month fails.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            ' The month's progress display is closed only after the save has
                            ' finished.
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        ' A failure outside the inner Try blocks lands here; nothing in this Catch
                        ' removes the month's sheet, so it stays as far as it was built.
                        EndProgressBar()
                        ' Example: if FreezeHeaderRow throws with message X, the user sees "April
                        ' could not be completed: X" with a warning icon, and then May's block
                        ' runs.
                        MessageBox.Show("April could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   May  -----------------------------------------------------------------------------------

                    Try
                        ' Same steps as April, in the same order. The twelve month blocks are
                        ' copies, so a change to one must be made to all of them.
                        If Mon_May = "Yes" Then
                            ' The May block tests only Mon_May, so it still runs after April has
                            ' failed or been skipped.
                            StartMayProgress()

                            ' Narration_Format and the steps after it act on whatever sheet
                            ' Month_May leaves active.
                            Month_May()
                            Narration_Format()
                            ' Empty columns are removed before any parent or primary group columns
                            ' are added to the sheet.
                            Del_EmpCol()

                            Try
                                ' When an earlier month has already run this step, the two
                                ' assignments inside only set values that are already True.
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ' ActShtName is overwritten for each month that reaches this
                                    ' line, replacing the previous month's sheet name.
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                ' WorksheetName is likewise overwritten for each month that
                                ' reaches this line.
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    ' If this call throws, the Catch that closes this Try skips
                                    ' May's narration step as well.
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        ' With Chk_DisplayNarration1 checked, May's sheet keeps
                                        ' its narration column.
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                ' This Select runs only if Add_Filter returned without an
                                ' exception.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            ' If April was saved, this save adds May on top of it, so April stays
                            ' on disk even if May's save fails.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        ' Ending the progress bar here closes May's display when the block fails
                        ' before its own EndProgressBar is reached.
                        EndProgressBar()
                        ' The month name in the message is written into each Catch, so it names
                        ' the block that failed.
                        MessageBox.Show("May could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   June  -----------------------------------------------------------------------------------

                    Try
                        ' A flag left as Nothing, for example when the dialog threw, compares
                        ' equal to an empty string in VB, not to "Yes", so June is skipped.
                        If Mon_June = "Yes" Then
                            StartJunProgress()

                            ' June's sheet comes from Month_June; every call below reaches it only
                            ' through the active sheet.
                            Month_June()
                            Narration_Format()
                            ' As in the months before it, empty columns are removed after the
                            ' narration is formatted.
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ' The name is read after Del_EmpCol, so it is the name of the
                                    ' sheet those steps left active.
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                ' This is read after the group step, which may have activated
                                ' another sheet.
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        ' An error in this deletion is ignored and does not stop
                                        ' the filter and freeze steps for June.
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                ' Select works on the active sheet, so this requires the June
                                ' sheet to still be active after Add_Filter.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            ' June is saved only when FreezeHeaderRow returns without an
                            ' exception.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        ' After this message the run goes on with July; no later month depends on
                        ' June finishing here.
                        MessageBox.Show("June could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   July  -----------------------------------------------------------------------------------

                    Try
                        ' July's block begins the second quarter of the financial-year order; its
                        ' steps match April's one for one.
                        If Mon_July = "Yes" Then
                            StartJulProgress()

                            ' Month_July runs only when Mon_July is exactly "Yes"; "yes" or "YES"
                            ' skip it.
                            Month_July()
                            Narration_Format()
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    ' Group columns are added after the empty columns have been
                                    ' removed, so only the columns kept are shifted.
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                ' WorksheetName is taken from the active sheet at this point, not
                                ' from a value returned by Month_July.
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    ' Chk_Columnar1 is read again for July, so a box state that
                                    ' changes during the run applies from the next month on.
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                ' Range("A1") here and Cells(1, 1) above both select the top-left
                                ' cell of the active sheet.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            ' Each monthly save writes the whole workbook, so sheets from earlier
                            ' months are written again as well.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        ' July's failure message is a warning; the run does not stop and goes on
                        ' to August.
                        MessageBox.Show("July could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   August  -----------------------------------------------------------------------------------

                    Try
                        ' August follows the same pattern; the flag Mon_Aug comes from the same
                        ' month dialog as the others.
                        If Mon_Aug = "Yes" Then
                            StartAugProgress()

                            Month_Aug()
                            ' Narration_Format must come directly after Month_Aug, while the month
                            ' sheet is active.
                            Narration_Format()
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    ' Alerts are turned on here, so later deletions in this month
                                    ' may show Excel prompts.
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                ' WorksheetName for August names the sheet active after the group
                                ' step, which may differ from ActShtName.
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                ' A failed filter on August does not stop the freeze and save
                                ' steps that follow.
                                GlobalVariable1.Add_Filter()
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            ' August's progress display ends here once the save has finished.
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        ' The Catch shows the exception text after the fixed prefix "August could
                        ' not be completed: ".
                        MessageBox.Show("August could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   September  -----------------------------------------------------------------------------------

                    Try
                        ' September is the sixth block; the only differences from April are the
                        ' flag, the start routine, the month routine and the message.
                        If Mon_Sep = "Yes" Then
                            StartSepProgress()

                            Month_Sep()
                            ' Narration_Format always follows the month routine directly, before
                            ' any column is deleted or added.
                            Narration_Format()
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ' The sheet name is read just before the call that adds the
                                    ' group columns, as in each other month.
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    ' The ledger-name step runs before the narration column is
                                    ' deleted, so it sees all the columns left after the group
                                    ' step.
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        ' Delete_NarrationCol is called only when the narration
                                        ' box is clear.
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            ' A successful save here means September is on disk even if October
                            ' fails.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        ' After the warning, the run goes on to October.
                        MessageBox.Show("September could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   October  -----------------------------------------------------------------------------------

                    Try
                        ' October begins the third quarter of the financial-year order.
                        If Mon_Oct = "Yes" Then
                            StartOctProgress()

                            Month_Oct()
                            Narration_Format()
                            ' Del_EmpCol runs unconditionally for each selected month, unlike the
                            ' optional steps after it.
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    ' An exception in the group step leaves the month sheet as
                                    ' Del_EmpCol left it.
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                ' This name is read before the narration column is deleted.
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        ' Errors from this deletion are caught by this inner Try
                                        ' and do not reach October's outer Catch.
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                ' Add_Filter and FreezeHeaderRow are separate calls, so freezing
                                ' can succeed when filtering fails.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            ' This ends October's progress display after the save.
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        ' Failures in this block end October's steps only; November's block runs
                        ' next.
                        MessageBox.Show("October could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   November  -----------------------------------------------------------------------------------

                    Try
                        ' November's block runs only if Mon_Nov is exactly "Yes".
                        If Mon_Nov = "Yes" Then
                            StartNovProgress()

                            Month_Nov()
                            Narration_Format()
                            ' Empty columns are removed before the group columns are considered.
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    ' AddingParentAndPrimaryGroup runs with alerts on, so any
                                    ' prompts it raises are shown to the user.
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    ' A failure in Load_CorrespondingLedgerName leaves November's
                                    ' narration column in place.
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                ' The A1 selection leaves the cursor at the top of the sheet
                                ' before FreezeHeaderRow runs.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            ' November's progress display ends here.
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        MessageBox.Show("November could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   December  -----------------------------------------------------------------------------------

                    Try
                        ' December is the ninth block in the run, since the order follows the
                        ' financial year rather than the calendar.
                        If Mon_Dec = "Yes" Then
                            StartDecProgress()

                            ' The following calls rely on Month_Dec leaving the December sheet
                            ' active.
                            Month_Dec()
                            Narration_Format()
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    ' ActShtName is set just before this call for December, as it
                                    ' is for each month.
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                ' WorksheetName now names December's active sheet.
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        ' Deleted only when Chk_DisplayNarration1 is clear;
                                        ' otherwise December keeps its narration.
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            ' December's progress display ends after its save.
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        ' The run carries on to January after this warning.
                        MessageBox.Show("December could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   January  -----------------------------------------------------------------------------------

                    Try
                        ' January through March come after December in this run, following the
                        ' April-to-March order.
                        If Mon_Jan = "Yes" Then
                            StartJanProgress()

                            ' Month_Jan's sheet is the target of every step below through the
                            ' active sheet.
                            Month_Jan()
                            Narration_Format()
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    ' The group step for January runs only when at least one of
                                    ' the four group boxes is checked.
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    ' January's ledger-name step depends on the same Chk_Columnar1
                                    ' box as the other months.
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                ' This selects A1 on January's sheet, provided Add_Filter leaves
                                ' that sheet active.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            ' Ends January's progress display after its save.
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        ' After this warning the run goes on to February.
                        MessageBox.Show("January could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   February  -----------------------------------------------------------------------------------

                    Try
                        ' February's block is the eleventh and runs only when Mon_Feb is exactly
                        ' "Yes".
                        If Mon_Feb = "Yes" Then
                            StartFebProgress()

                            Month_Feb()
                            Narration_Format()
                            ' Empty columns go before the optional group columns are added.
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    ' If this throws, February continues with the ledger-name and
                                    ' narration steps.
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        ' February keeps its narration column only when the
                                        ' narration box is checked.
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                ' Filter errors are ignored for February as for every month.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            ' February's progress display is ended after its save.
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        ' The run goes on to March after this warning.
                        MessageBox.Show("February could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    '------------------------------------------------------------   March  -----------------------------------------------------------------------------------

                    Try
                        ' March is the last month. When it is selected, its sheet is the active
                        ' sheet that the final steps below act on.
                        If Mon_Mar = "Yes" Then
                            ' Mon_Mar must be exactly "Yes" for this block to run.
                            StartMarProgress()

                            ' The steps after this work on whatever sheet Month_Mar leaves active.
                            Month_Mar()
                            Narration_Format()
                            Del_EmpCol()
                            Try
                                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    ' The group step for March runs under the same four-box test
                                    ' as the other months.
                                    AddingParentAndPrimaryGroup()
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                If Chk_Columnar1.Checked = True Then
                                    ' If March's ledger-name step throws, its narration step is
                                    ' skipped too.
                                    Call Load_CorrespondingLedgerName()
                                End If
                                Try
                                    If Chk_DisplayNarration1.Checked = True Then
                                    Else
                                        Delete_NarrationCol()
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Try
                                GlobalVariable1.Add_Filter()
                                ' Selecting A1 here is the last selection made before March's
                                ' header row is frozen.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.FreezeHeaderRow()
                            ' Saves March along with every month built before it.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        ' A March failure is reported and the run still goes on to the closing
                        ' steps below.
                        MessageBox.Show("March could not be completed: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    Try
                        ' These act only on the active sheet, which is the last month built or the
                        ' merged sheet, not on every month sheet.
                        Call EmpRow()
                        ' Autofit sizes every column of the active sheet to fit its widest entry.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        ' Late-bound members are matched without regard to case, so "cells" and
                        ' "select" resolve as Cells and Select.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Mon_Consolidate is set by the same month dialog; only the exact text
                        ' "Yes" merges the months.
                        If Mon_Consolidate = "Yes" Then
                            ' Saved before LoadAppendFiles, so the month sheets as built are on
                            ' disk before the merge starts.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            ' Each month ended its own progress display, so a new bar is started
                            ' for the merge.
                            STartProgressBar()
                            ' Everything after this call acts on whatever sheet LoadAppendFiles
                            ' leaves active.
                            LoadAppendFiles()
                            ' WSName is used to reach the sheet's Sort object; the key and the
                            ' range are taken from the active sheet.
                            Dim WSName As String = Nothing
                            ' Read after LoadAppendFiles, so the sort below acts on whatever sheet
                            ' that call leaves active.
                            WSName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            Try

                            Catch ex As Exception
                            End Try
                            ' Range with no sheet named refers to the active sheet. That sheet is
                            ' WSName only while nothing activates another sheet between reading
                            ' WSName and applying this sort.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WSName).Sort.SortFields.Clear()
                            ' Key A2 sorts on column A in ascending order by value, ignoring case.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WSName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WSName).Sort
                                ' A1:XFD1048576 is the whole grid of an .xlsx sheet (16,384
                                ' columns by 1,048,576 rows). Row 1 is kept in place as the
                                ' header, and every data row is sorted.
                                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                                ' Example: with 500 data rows, row 1 stays at the top and rows 2
                                ' to 501 are reordered by column A.
                                .Header = XlYesNoGuess.xlYes
                                ' MatchCase False means "Cash" and "cash" sort as equal.
                                .MatchCase = False
                                ' Constants.xlBoth has the value 1, the same value as
                                ' xlTopToBottom, so rows are sorted rather than columns.
                                .Orientation = Constants.xlBoth
                                ' xlPinYin orders Chinese text by its phonetic reading; other text
                                ' sorts in the usual way.
                                .SortMethod = XlSortMethod.xlPinYin
                                ' Apply runs the sort with the fields and settings set above;
                                ' nothing is reordered until this call.
                                .Apply()
                            End With
                            ' The merged and sorted sheet is saved before the column B sort below.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            ' This ends the bar started for the merge.
                            EndProgressBar()
                        End If
                    Catch ex As Exception
                    End Try

                    ' This sort runs whether or not the merge step above ran or failed.
                    Try
                        Dim WSName As String = Nothing
                        ' The name is read afresh here, because the merge step may have changed
                        ' the active sheet.
                        WSName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ' Selecting B2 does not affect the sort, which names its key and range
                        ' directly.
                        Globals.ThisAddIn.Application.Range("B2").Select()
                        ' Clearing the fields drops the column A key set above, so the final order
                        ' is by column B alone. This block runs whether or not the months were
                        ' merged, and it sorts whichever sheet is active.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WSName).Sort.SortFields.Clear()
                        ' Example: column B values "Cash", "Bank" and "Advance" end in the order
                        ' Advance, Bank, Cash beneath the header row.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WSName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WSName).Sort
                            ' The range covers the whole grid again, so every filled column moves
                            ' together with column B.
                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                            .Header = XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Constants.xlBoth
                            .SortMethod = XlSortMethod.xlPinYin
                            .Apply()
                        End With
                        ' After the sort, A1 is selected so the sheet shows its top-left corner.
                        Globals.ThisAddIn.Application.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    ' Any error in this block, such as a missing Sheet1, only skips the delete.
                    Try
                        ' Alerts may have been switched on again by the parent and primary group
                        ' step, so they are turned off once more so that Delete does not prompt.
                        ' If there is no Sheet1, the exception is ignored.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' Sheets with no workbook named looks in the active workbook, so this
                        ' removes Sheet1 there.
                        Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()

                    Catch ex As Exception
                    End Try
                    ' An error while building the index sheet also skips the save inside this Try.
                    Try
                        ' With the box clear, no index sheet is built, but the save below still
                        ' runs.
                        If Chk_IndexSheet2.Checked = True Then
                            Dim WSName As String = Nothing
                            ' The active sheet is read after Sheet1 has been deleted, so it names
                            ' whichever sheet Excel activated in its place.
                            WSName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            ' Excel will not delete the last sheet in a workbook. So when no month
                            ' sheet was made, Sheet1 survives the delete above and is still active
                            ' here, and no index sheet is built.
                            If WSName = "Sheet1" Then
                            Else
                                ' IndexSheet runs only when the active sheet is not named Sheet1.
                                IndexSheet()
                            End If
                        End If
                        ' The workbook is saved whether or not an index sheet was added.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Catch ex As Exception
                    End Try

                    ' Reached only when the run completes all the steps above.
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    ' Both settings end True here, whatever values the month steps left them with.
                    Globals.ThisAddIn.Application.ScreenUpdating = True


                End If
            End If
        End If


    End Sub

End Class
