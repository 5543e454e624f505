' For each checked master sheet whose cell C1 reads "IsBillWiseOn", checks that every Parent value
' on it names a group under Sundry Debtors or Sundry Creditors in the open Tally company. The
' group names are fetched over ODBC into a new sheet through an Excel QueryTable. The shared
' fields gReFirstFld, gReSecFld and gREQryStr are then set to compare the two sheets,
' FrmResultsEarlyBinding is called, and its result is read from cDs.Tables(0). Missing parents are
' pasted onto a new red-tabbed sheet, and a False is appended to ListOfValidOrNot. Screen updating
' and alerts stay off for the run and are switched back on at each exit.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports System.Threading
Imports WINCER_GRD.StringFunctions

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A failed Tally connection, an empty group list or a failed result binding ends the whole
    ''' method. A missing sheet, a failed group fetch or an error in the comparison step skips only
    ''' that sheet.
    ''' </summary>
    Protected Sub ValidateBillWise()
        ' Kept off across the loop so switching, adding and deleting sheets neither redraws the
        ' screen nor raises confirmation prompts; the last lines of the method restore both.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            For i = 0 To chkl_ModulesMasters.CheckedItems.Count - 1
                ' The sheet is found by the checked item's text. A name not in the workbook
                ' is reported and that item is skipped.
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_ModulesMasters.CheckedItems.Item(i).ToString).Activate()
                Catch ex As Exception
                    MessageBox.Show(Me, "Sheet '" & chkl_ModulesMasters.CheckedItems.Item(i).ToString & "' could not be opened." + vbCrLf + ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Continue For
                End Try
                Dim val_IsBillWiseOn As String
                val_IsBillWiseOn = Nothing
                ' Cell C1 of the input sheet is the flag. Any other value skips the sheet before
                ' Tally is contacted.
                val_IsBillWiseOn = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Value
                EndPrb()
                If val_IsBillWiseOn <> "IsBillWiseOn" Then Continue For
                WINCER_PF.processThread.Show("Validating Bill-Wise Ledgers...Please wait")
                ValidateInputDataMandatoryField()
                ' Set off again after the mandatory-field check, so the remaining steps run the
                ' same way whatever state that call leaves behind.
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim ReFirstFld As String = Nothing
                ' The input sheet's name, used later as the first table in the comparison query.
                ReFirstFld = chkl_ModulesMasters.CheckedItems.Item(i).ToString
                Dim ReSecFld As String = Nothing
                Try
                    Dim TSpaceName1 As String = Nothing
                    TSpaceName1 = "$Name as [Parent] from Groups where $_PrimaryGroup = 'Sundry Debtors' or $_PrimaryGroup ='Sundry Creditors'"
                    Dim DBName1 As String = Nothing
                    DBName1 = "Groups"
                    Dim objConnection1 As Object = Nothing
                    Dim objRecordset1 As Object = Nothing
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' matching the host process's bitness is opened.
                        If (IntPtr.Size = 4) Then
                            objConnection1 = CreateObject("ADODB.Connection")
                            objConnection1.Open("DSN=TallyODBC_9000;")
                        ElseIf (IntPtr.Size = 8) Then
                            objConnection1 = CreateObject("ADODB.Connection")
                            objConnection1.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        ' A connection that will not open is reported as Tally not running and
                        ' ends the whole method, not just this sheet.
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch exCur As Exception
                    End Try
                    Dim TallyCount1 As Integer = 1
                    Try
                        objRecordset1 = CreateObject("ADODB.Recordset")
                        ' ADO constants: CursorLocation 3 is adUseClient, and the 1 and 3 passed
                        ' to Open are adOpenKeyset and adLockOptimistic.
                        objRecordset1.CursorLocation = 3
                        ' Selects the name of each Sundry Debtors or Sundry Creditors group,
                        ' aliased as Parent to match the input sheet's column.
                        objRecordset1.Open("Select $Name as [Parent] from Groups where $_PrimaryGroup = 'Sundry Debtors' or $_PrimaryGroup ='Sundry Creditors'", objConnection1, 1, 3)
                        Try
                            HttpReplace()
                        Catch exCur As Exception
                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                        If objConnection1 IsNot Nothing Then objConnection1.Close()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch exCur As Exception
                    End Try
                    gFName = "Ledger Groups"
                    ' The new sheet goes after the input sheet and becomes active, so the
                    ' ActiveSheet calls below act on it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("BW_Ledgers_Tally")
                        ' ReSecFld keeps the name actually assigned; it becomes the second table
                        ' in the comparison.
                        ReSecFld = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("BW_Ledgers_Tally")
                        ReSecFld = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End Try
                    Try
                        Delimiters()
                    Catch exCur As Exception
                    End Try
                    Try
                        ' The QueryTable reads from the open recordset when Refresh runs and
                        ' writes from A1. The recordset and connection are therefore closed only
                        ' in the Finally, after Refresh.
                        Dim objQueryTable As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordset1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        ' Replaces any DataSet left from a previous sheet before this sheet's
                        ' comparison.
                        cDs = New DataSet
                        objQueryTable.Refresh()
                    Finally
                        ' State 0 is adStateClosed, so only an open recordset is closed.
                        If objRecordset1 IsNot Nothing AndAlso objRecordset1.State <> 0 Then objRecordset1.Close()
                        objConnection1.Close()
                    End Try
                    objConnection1 = Nothing
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        ' Selects the header row from A1 to the last contiguous filled cell so
                        ' that "$" can be stripped from the field names. A1 is then set to Parent
                        ' explicitly.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                          MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ' Selecting row 2 before FreezePanes freezes row 1 as the header.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try
                        Try
                            ' Empty cells in the first five columns of row 2 mean Tally returned
                            ' no groups. The sheet is deleted without a prompt, because alerts are
                            ' off, and the method ends, so later checked sheets are not validated.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                              Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                             Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                             Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                              Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                                Globals.ThisAddIn.Application.ActiveSheet.Delete()
                                Globals.ThisAddIn.Application.ScreenUpdating = True
                                Globals.ThisAddIn.Application.DisplayAlerts = True
                                Exit Sub
                            End If
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                        ' A formatting failure only closes the progress bar; the comparison below
                        ' still runs.
                        EndProgressBar()
                    End Try
                Catch ex As Exception
                    ' A failure while fetching groups marks this sheet invalid and moves on to the
                    ' next one.
                    ListOfValidOrNot.Add(False)
                    EndProgressBar()
                    MessageBox.Show(Me, ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Continue For
                End Try
                Try
                    ' The trailing "$" is how a worksheet is named as a table in Excel ODBC/OLE DB
                    ' SQL; for example, a sheet Ledgers is queried as [Ledgers$].
                    gReFirstFld = ReFirstFld + "$"
                    gReSecFld = ReSecFld + "$"
                    gFName = "E2TallySoft"
                    EmptyAuditLogVariables()
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    ' Returns each Parent on the input sheet that has no equal Parent on the Tally
                    ' sheet. Group By collapses repeats, so a missing group used by three ledgers
                    ' is listed once.
                    gREQryStr = "SELECT pf.[Parent] FROM [" & gReFirstFld & "] AS pf WHERE pf.[Parent] Not IN (SELECT sf.[Parent] FROM [" & gReSecFld & "] AS sf) Group By pf.[Parent]"
                    ' The workbook's full path is stored in s, alongside the query fields, before
                    ' FrmResultsEarlyBinding is called.
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Dim sh As New FrmNavigate
                    With sh
                        If FrmResultsEarlyBinding() = True Then
                            ' Zero rows means every ledger's group exists in Tally. The loop then
                            ' moves on to the remaining checked sheets.
                            If cDs.Tables(0).Rows.Count = 0 Then
                                EndProgressBar()
                                Continue For
                            Else
                                ' This method adds only False entries; a sheet with no missing
                                ' parents adds nothing to ListOfValidOrNot.
                                ListOfValidOrNot.Add(False)
                            End If
                            If cDs.Tables(0).Rows.Count <> 0 Then sh.DataGridView1.DataSource = cDs.Tables(0)
                            ' Inserted after the active Tally group sheet; it becomes the active
                            ' sheet for the paste below.
                            Dim newsheet1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                            Dim val_Nav As String = "Ledgers_InvalidParent"
                            Try
                                Dim sheetName As String = Nothing
                                sheetName = ListOfSheetNames(val_Nav)
                                ' A naming failure is ignored, and the sheet keeps the default
                                ' name Excel gave it.
                                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
                            Catch ex As Exception
                            End Try
                            Try
                                Globals.ThisAddIn.Application.Cells.Select()
                                Globals.ThisAddIn.Application.Selection.UnMerge()
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                            Catch ex As Exception
                            End Try

                            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                            Dim misValue As Object = System.Reflection.Missing.Value
                            With xlWorkSheet
                                .Range("A1", misValue).EntireRow.Font.Bold = True

                                ' Header text is left out of the copy, so the clipboard holds only
                                ' data rows. These are pasted from A2, and A1 gets its header
                                ' afterwards.
                                sh.DataGridView1.ClipboardCopyMode() = Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                sh.DataGridView1.SelectAll()
                                Dim dataInClipboard As String = TryCast(sh.DataGridView1.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                                Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)
                                ' The end row is RowCount + 1 because the data starts on row 2;
                                ' with four grid rows the range ends on row 5, and the end column
                                ' comes from ConvertToLetter(ColumnCount).
                                .Range("A2:" & ConvertToLetter(sh.DataGridView1.ColumnCount) & sh.DataGridView1.RowCount + 1, misValue).Select()
                                System.Threading.Thread.Sleep(5000)
                                ' Pastes the Unicode text placed on the clipboard above; the
                                ' clipboard is then cleared.
                                .Paste()
                                Clipboard.Clear()
                            End With
                            releaseObject1(xlWorkSheet)
                            Globals.ThisAddIn.Application.Cells(1, 1).Value = "Parent"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                            Globals.ThisAddIn.Application.Cells(1, 1).Select()
                            ' The Color value 255 is pure red, because red occupies the low byte
                            ' of Excel's colour value.
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                            EndProgressBar()
                        Else
                            ' A failed binding marks the sheet invalid, shows WINCER_Err_Msg and
                            ' ends the whole method.
                            ListOfValidOrNot.Add(False)
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            MessageBox.Show(Me, "Error in Result Binding" + vbCrLf + WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        sh = Nothing
                    End With
                Catch ex As Exception
                    ' An error in the comparison or output step closes the progress bar, and the
                    ' loop continues without adding False.
                    EndProgressBar()
                End Try
                EndProgressBar()
            Next
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(Me, ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Reached after the loop completes or after the outer catch; the early exits restore these
        ' settings themselves.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
