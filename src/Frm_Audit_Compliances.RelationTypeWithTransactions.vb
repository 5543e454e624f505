' Pulls the ledgers marked as related parties from an ODBC source through late-bound ADODB objects
' and writes them into a new worksheet of the active Excel workbook through a QueryTable. Control
' runs in this order: open the connection, open the recordset, add and name the sheet, bind and
' refresh the QueryTable, close the connection, then reformat the cells. Later steps act on
' Excel's active sheet and selection, so they depend on the new sheet staying active. Progress-bar
' handling and other shared helpers come from GlobalVariable1.
Imports System.Net.Mail
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Lists ledgers flagged as related parties on a new sheet. Connection and query failures show
    ''' a message and return before any sheet is added. Any later error shows a message.
    ''' </summary>
    Private Sub RelationTypeWithTransactions()
        ' Declared outside the outer Try so that the outer Catch can still close the connection if
        ' a later step throws.
        Dim objADO As Object = Nothing
        Try
            GlobalVariable1.STartProgressBar()
            Dim objRS As Object = Nothing
            Dim objResults As Excel.QueryTable
            Dim i As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the process bitness.
                If (IntPtr.Size = 4) Then
                    objADO = CreateObject("ADODB.Connection")
                    objADO.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objADO = CreateObject("ADODB.Connection")
                    objADO.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' An early Return skips the EndProgressBar call at the end, so the progress bar is
                ' stopped and screen updating restored here.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Return
            End Try
            i = 1


            Try
                objRS = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. In the Open call, 1 is adOpenKeyset and 3 is adLockOptimistic.
                ' The Where clause keeps only ledgers whose related-party flag equals 'Yes'.
                objRS.CursorLocation = 3
                objRS.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [PrimaryGroup], $IsRelatedParty as [RelatedParty], $RelationType as [RelationType], $OpeningBalance as [OpeningBalance], $_ClosingBalance as [ClosingBalance] From Ledger Where $IsRelatedParty = 'Yes'", objADO, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Same cleanup as the connection failure path, because this Return also leaves
                ' before the progress bar is ended.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Return
            End Try

            Try

                GlobalVariable1.HttpReplace()
            Catch ex As Exception


            End Try

            ' With every argument Missing, Sheets.Add inserts a sheet before the active one and
            ' makes it active. All later steps address ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Missing.Value, Missing.Value, Missing.Value, Missing.Value)

            Try
                ' Renaming throws if a sheet with this name already exists. The fallback then
                ' appends the current millisecond, for example "LL_RelationTypeWithTrans_437".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_RelationTypeWithTrans"

            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_RelationTypeWithTrans" & "_" & Now.Millisecond
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound to the open recordset and writes from A1 of the new sheet,
            ' which is found through its index.
            objResults = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet

            ' Refresh copies the recordset rows into the sheet. The connection is closed only
            ' afterwards, because the recordset reads through it.
            objResults.Refresh()
            objADO.Close()
            objADO = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects A1 through the last contiguous filled cell to its right, which is the
                ' header row written by the QueryTable.
                Dim LLastRow = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                LLastRow.Select

                ' Removes "$" from the header cells. The next lines then set every header to a
                ' fixed name.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "RelatedParty"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "RelationType"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "OpeningBalance"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "ClosingBalance"

                ' Column D holds the related-party flag. The partial-match replacements run in
                ' this order so that "-1" becomes "Yes" as a whole; the "1" pass alone would turn
                ' "-1" into "-Yes". The header "RelatedParty" contains no digits, so it is left
                ' unchanged.
                Globals.ThisAddIn.Application.ActiveSheet.Range("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart,
                                                         SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Try
                    ' Applies the Comma number style to the two balance columns. Any error here is
                    ' ignored so that the remaining formatting still runs.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                ' Selecting row 2 before FreezePanes freezes everything above it, which keeps the
                ' header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try

                    Try
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    Try

                        ' If cells A2 to E2 are all empty, the query returned no ledgers. The
                        ' whole sheet is then cleared and left with a single "No Records Found"
                        ' cell.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing _
                   And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' An error during formatting stops the progress bar and turns alerts back on. The
                ' sheet keeps whatever data was already written to it.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' This path is reached only after both early-return checks have passed. A failing
            ' Close is swallowed so that the original error message is still shown.
            If objADO IsNot Nothing Then
                Try
                    objADO.Close()
                Catch
                End Try
                objADO = Nothing
            End If
            GlobalVariable1.EndProgressBar()

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


End Class
