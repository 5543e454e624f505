' Pulls every Tally ledger whose primary group is Sundry Debtors and whose closing balance is
' above zero over ODBC. It loads them into a new worksheet through an Excel QueryTable, then
' formats that sheet and deletes rows whose Closing Balance is below zero. The form's
' Chk_PrimaryGroup and Chk_Parent boxes decide which optional columns are kept. Control runs
' strictly top to bottom: open connection, open recordset, add sheet, refresh QueryTable, close
' connection, then reshape the sheet. Every later step works on ActiveSheet, so the new sheet must
' stay active throughout. The sheet name is stored in CurrentSheetName and GlobalVariable1.cDs is
' replaced.
Imports System.Linq
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Data.OleDb



Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "Sundry Debtor With Cr. Balance"
    ''' <summary>
    ''' The outer Try turns any unhandled error into an error message box after closing the
    ''' connection, while the inner Try around formatting only ends the progress bar.
    ''' </summary>
    Private Sub SundryDebtorsCrBal()

        ' Declared outside the Try blocks so the outer Catch can still close it.
        Dim adCon As Object = Nothing
        Try
            Dim objqt As QueryTable
            Dim adRec As Object = Nothing
            Dim i As Integer

            Try
                ' The DSN follows the process bitness; if IntPtr.Size were neither 4 nor 8, adCon
                ' stays Nothing and the recordset open below fails into its Catch.
                If IntPtr.Size = 4 Then
                    adCon = CreateObject("ADODB.Connection")
                    adCon.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    adCon = CreateObject("ADODB.Connection")
                    adCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the DSN is reported as Tally not being open, and the method
                ' leaves after restoring screen updating.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Failures of HttpReplace are ignored here and at each later call.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            i = 1
            Try
                adRec = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor; the Open arguments 1 and 3 are the keyset
                ' cursor and optimistic lock.
                adRec.CursorLocation = 3
                ' The query aliases each Tally field to a readable column name and already keeps
                ' only Sundry Debtors ledgers with a closing balance above zero.
                adRec.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And $_ClosingBalance > 0", adCon, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The connection is closed here because the method exits before the normal close
                ' further down.
                If adCon IsNot Nothing Then adCon.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try


            ' The added sheet becomes the active sheet, and everything below addresses it through
            ' ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming throws if a sheet with this name already exists; the fallback appends
                ' the current millisecond (0 to 999), and a second clash escapes to the outer
                ' Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_SundryDebtorsWithCrBal"
                CurrentSheetName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_SundryDebtorsWithCrBal" & "_" & Now.Millisecond
                CurrentSheetName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound to the open recordset with its top-left corner at A1, and
            ' the rows are only written by Refresh.
            objqt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adRec, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet

            objqt.Refresh()

            ' The connection is closed only after Refresh, because the QueryTable reads from the
            ' recordset during Refresh.
            adCon.Close()
            adCon = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the header row from A1 to the last contiguous filled cell on its right
                ' and strips any "$" left from Tally field names, before the headers are
                ' overwritten with fixed text.
                Dim xlt As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                xlt.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes row 1, so the headers stay
                ' visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Column D holds Closing Balance, so it gets the Comma number style and right
                    ' alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = XlHAlign.xlHAlignRight
                Catch objex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Autofilter()
                Catch objex As Exception

                End Try

                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Dim LastRow As Integer
                ' UsedRange counts the header too; for example, a header plus 5 ledgers gives
                ' LastRow 6.
                LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With exactly one data row, the balance text in D2 is checked for a minus
                    ' sign, and the row is deleted if one is found.
                    If LastRow = 2 Then
                        Dim balval As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        If balval.Contains("-") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRow & "").Select()

                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        End If
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()

                            ' For LastRow 6 this writes "=IF(RC[-1]:R[4]C[-1]>0,TRUE,FALSE)" into
                            ' E2. It is filled down to E6 and pasted back as values, giving a
                            ' TRUE/FALSE helper column.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & LastRow - 2 & "]C[-1]>0,TRUE,FALSE)"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRow))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRow & "").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Try
                                ' If no cell reads False, Find returns Nothing and Select throws,
                                ' so the helper column is dropped and the filter-and-delete step
                                ' is skipped.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, _
                                SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo SelectFirstCell
                            End Try

                            ' When a False exists, the helper column is removed and the negative
                            ' rows are deleted below.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try

                        ' Rows 2 to LastRow are selected first. After the filter on column 4 for
                        ' values below zero, deleting that selection removes only the rows the
                        ' filter leaves visible.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRow & "").Select()

                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & LastRow & "").Autofilter(Field:=4, Criteria1:="<0", Operator:=XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                    End If

SelectFirstCell:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' ShowAllData clears the filter so the remaining ledgers become visible again.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch objex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B; the reverse order would shift Primary
                    ' Group into B and delete the wrong column.
                    If Chk_PrimaryGroup.Checked = False Then Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    If Chk_Parent.Checked = False Then Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch objex As Exception

                End Try

                Try
                    ' All five cells of row 2 being empty means no ledger rows remain. The whole
                    ' sheet grid, A1 to XFD1048576, is then cleared and replaced by a single
                    ' message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If


                Catch objex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' A failure while shaping the sheet leaves whatever was already written on the
                ' sheet and shows no message.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Errors not handled above, including a second sheet-name clash, close any open
            ' connection and show the exception text.
            GlobalVariable1.EndProgressBar()
            If adCon IsNot Nothing Then
                adCon.Close()
                adCon = Nothing
            End If
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region


End Class
