' Pulls every ledger whose parent is Loans (Liability) and whose closing balance is non-zero from
' Tally through an ODBC DSN, and writes the rows into a new worksheet through a QueryTable bound
' to the ADO recordset. The sheet is then formatted with headers, alignment, a frozen header row,
' Comma style on the balance, and an AutoFilter. The Parent and Primary Group columns are removed
' when their checkboxes are cleared, and an empty result is replaced by a single message. The
' connection must be open before the query runs and is closed only after Refresh has copied the
' rows into the sheet.
Imports Microsoft.Office.Interop.Excel

Imports System.Text.RegularExpressions
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub LoansRepayments4Ledgers()

        Dim cn = Nothing
        Try
            Dim Qt As QueryTable

            Dim rs = Nothing
            Dim i As Integer
            Dim drr
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so this picks the
                ' DSN whose bitness matches the running Excel process, since ODBC DSNs are
                ' registered per bitness.
                If IntPtr.Size = 4 Then
                    ' Create ADO connection object and open connection
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    ' Create ADO connection object and open connection
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            i = 1
            Try

                rs = CreateObject("ADODB.Recordset")
                ' The ADO constants are 3 = adUseClient here, and 1, 3 = adOpenKeyset with
                ' adLockOptimistic in the Open call below.
                rs.CursorLocation = 3
                ' $Parent is the ledger's immediate parent, so ledgers held under a sub-group of
                ' Loans (Liability) are not returned. Zero balances are dropped at the source.
                rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $Parent = 'Loans (Liability)' And $_ClosingBalance <> 0", cn, 1, 3)


                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failed query still leaves an open connection, so it is closed here, ignoring
                ' any close error, before reporting and exiting.
                If cn IsNot Nothing Then
                    Try
                        cn.Close()
                    Catch
                    End Try
                    cn = Nothing
                End If
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try


            ' The new sheet becomes the active sheet, and every later ActiveSheet reference relies
            ' on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel rejects a duplicate sheet name, so a second run falls back to a name with
                ' a millisecond suffix from 0 to 999, moved on past any name already taken.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_LoansRepayments"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = FreeSheetName("LL_LoansRepayments_")
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Add worksheet query bound to the recordset
            drr = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables _
                       .Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            qt = drr

            GlobalVariable1.cDs = New DataSet

            ' Refresh writes the recordset's field names into row 1 and one data row per ledger
            ' below it.
            qt.Refresh()

            ' The connection is released only now, because the QueryTable reads the recordset
            ' during Refresh.
            cn.Close()

            cn = Nothing


            Try


                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select


                ' The selection runs from A1 to the last filled cell of the header row, so the "$"
                ' strip below touches only header text.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select


                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
                    XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat _
                    :=False)

                ' The fixed header names follow the column order of the SELECT list.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes makes the split fall below row 1, so
                ' the header stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True



                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = XlHAlign.xlHAlignCenter
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' Column D is Closing Balance only while all four columns exist. That is why
                    ' the number style is applied before any column is deleted.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try

                Try

                    Globals.ThisAddIn.Application.Range("A1").Select()

                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try


                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' C is deleted before B on purpose. If B went first, Primary Group would shift
                    ' into B and "C:C" would then delete Closing Balance.
                    If Chk_PrimaryGroup.Checked = False Then Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    If Chk_Parent.Checked = False Then Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception
                End Try

                Try
                    ' Row 2 is tested across five columns because, after any deletions, the sheet
                    ' has two to four columns and the rest are blank. When the query returned
                    ' nothing, every one of them is empty.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then

                        ' The whole sheet grid is cleared so that only the message remains.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            If cn IsNot Nothing Then
                Try
                    cn.Close()
                Catch
                End Try
                cn = Nothing
            End If

            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
