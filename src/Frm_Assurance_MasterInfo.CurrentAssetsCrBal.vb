' Builds an Excel worksheet of Current Assets ledgers read from Tally over ODBC, as part of the
' form. CurrentAssetsCrBal picks an ODBC DSN by process bitness, opens an ADODB recordset of
' ledgers in the Current Assets primary group with a closing balance above zero, and loads it into
' a new sheet through a QueryTable. It then formats the sheet and deletes rows whose balance reads
' as negative. It drops the Parent and Primary Group columns unless their checkboxes are ticked,
' and writes "No Records Found" when no data row remains. Connection and query failures stop the
' progress bar, show a message and return early, while most formatting errors are swallowed.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the form-level CurrentSheetName to the sheet actually created, replaces
    ''' GlobalVariable1.cDs with a new DataSet, and reads Chk_PrimaryGroup and Chk_Parent to decide
    ''' which columns survive.
    ''' </summary>
    Private Sub CurrentAssetsCrBal()
        Dim co1 As Object = Nothing
        Try
            Dim readerEx As Object
            Dim qt As QueryTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN follows
                ' the bitness of the host process. Any other size leaves co1 as Nothing.
                If IntPtr.Size = 4 Then
                    co1 = CreateObject("ADODB.Connection")
                    co1.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    co1 = CreateObject("ADODB.Connection")
                    co1.Open("DSN=TallyODBC64_9000;")
                End If
            Catch exConn As Exception
                ' A failed Open means there is no usable connection, so the progress bar is
                ' stopped and screen updating is restored before returning.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            Dim i As Integer = 1

            Try
                readerEx = CreateObject("ADODB.Recordset")

                ' 3 is adUseClient, so the recordset's rows are held on the client side.
                readerEx.CursorLocation = 3

                ' Cursor type 1 is adOpenKeyset and lock type 3 is adLockOptimistic. The Where
                ' clause already limits rows to the Current Assets primary group with a closing
                ' balance above zero.
                readerEx.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Current Assets' And $_ClosingBalance > 0", co1, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch exHttp As Exception

                End Try
            Catch exRs As Exception
                ' The connection opened above is still open here, so it is closed before leaving.
                If co1 IsNot Nothing Then co1.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails when a sheet of that name already exists. The fallback appends
                ' the current millisecond (0 to 999), and CurrentSheetName records whichever name
                ' took effect.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CurrentAssetsWithCrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CurrentAssetsWithCrBal_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' The recordset itself is the QueryTable source. Nothing is written to the sheet until
            ' Refresh below places the result at A1.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=readerEx, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            ' cDs is replaced with an empty DataSet, and nothing in this method fills it.
            GlobalVariable1.cDs = New DataSet()

            qt.Refresh()
            ' The connection is closed only after Refresh has copied the rows into the sheet.
            co1.Close()

            co1 = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim ShtRangeF As Object
                ShtRangeF = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                ShtRangeF.Select

                ' Any "$" is stripped from the header row, and then the four headings are written
                ' explicitly, so later steps can rely on column D being Closing Balance.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, which
                ' keeps the header row in view.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim RCount As Integer

                Try
                    ' Applies comma style and right alignment to the balance column. If this
                    ' fails, the column keeps the format it was loaded with.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex1234 As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch exx As Exception

                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch exx As Exception

                End Try
                ' UsedRange counts the header, so RCount = 2 means exactly one data row.
                RCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    If RCount = 2 Then
                        ' With a single row, the sign is read from the text of D2. A value
                        ' containing "-" is treated as negative and its row is deleted, leaving
                        ' only the header.
                        Dim D2Value As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        If D2Value.Contains("-") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & RCount & "").Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        End If
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select

                            ' The R1C1 reference spans column D from this row down RCount - 2
                            ' rows, so with RCount = 10, E2 refers to D2:D10. AutoFill shifts the
                            ' reference row by row, and the results are pasted back as values so
                            ' the Find below searches plain TRUE/FALSE text.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & (RCount - 2) & "]C[-1]>0,TRUE,FALSE)"

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").select
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & RCount))

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & RCount & "").select
                            Globals.ThisAddIn.Application.Selection.Copy
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").select
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Try
                                ' Find returns Nothing when no FALSE exists, so calling Select
                                ' throws. The catch then removes the helper column and jumps past
                                ' the negative-row deletion.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                                GoTo NoNegativeBalances
                            End Try

                            ' A FALSE was found, so the helper column is removed before filtering,
                            ' which keeps the filter to A:D.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                        Catch EXy As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & RCount & "").Select()
                        ' Filtering column 4 for values below zero leaves only negative balances
                        ' visible. Deleting the selected rows while the filter is on acts on those
                        ' visible rows.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & RCount & "").AutoFilter(Field:=4, Criteria1:="<0", Operator:=XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    End If
NoNegativeBalances:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                    ' Clears the filter. When no filter is active this throws, and the catch
                    ' swallows it.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex1 As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is removed before B so that B still holds Parent. In the reverse
                    ' order, Primary Group would shift into B first, and the C delete would remove
                    ' Closing Balance.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex1 As Exception

                End Try



                Try

                    ' Five cells in row 2 are checked because the number of columns left depends
                    ' on the checkboxes. If all are empty, no data row remains.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' Clears the whole sheet, headers included, before writing the message.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If


                Catch ex12 As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch exx As Exception

                ' A formatting failure leaves the sheet as far as it got, stops the progress bar
                ' and turns alerts back on.
                GlobalVariable1.EndProgressBar()


                Globals.ThisAddIn.Application.DisplayAlerts = True


            End Try


        Catch ex As Exception
            ' co1 is Nothing once it has been closed after the refresh, so it is closed here only
            ' when the failure came earlier.
            If co1 IsNot Nothing Then co1.Close()
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
