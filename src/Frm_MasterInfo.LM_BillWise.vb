' Copies each ledger's bill-wise and credit settings from a Tally company over ODBC into a new
' Excel worksheet, then formats it as a filterable report. LM_BillWise opens an ADODB connection,
' queries the Ledger table, binds the recordset to a QueryTable on a freshly added sheet and
' refreshes it. It then closes the recordset and connection, rewrites the header row, applies
' alignment, freeze panes and an autofilter, calls shared helpers, and turns 0/1 flags into
' No/Yes. If connecting or querying fails, it stops the progress display, turns screen updating
' back on, shows a message and exits early; most formatting errors are silently ignored.
Imports Microsoft.Office.Interop

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "LM_BillWise"
    Public Sub LM_BillWise()
        ' Screen updating and alerts are switched off so the sheet creation, renaming and
        ' replacements below run without redraws or confirmation prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Try
                Dim strSelect As String = Nothing
                Dim strCondition, strType As String
                strCondition = Nothing
                strType = Nothing

                ' Each Tally field is selected with its $ prefix and given an alias, and this
                ' column order fixes the positions used later: the headers written into columns 1
                ' to 9 and the flag range B:G.
                strSelect = "$Name As [LedgerName], $IsBillWiseOn As [BillWiseOn], $IsInterestOn As [InterestOn], $InterestOnBillwise As [InterestOnBillwise], $OverrideInterest As [OverrideInterest], $OverRideCreditLimit As [OverRideCreditLimit], $IsCreditDaysChkOn As [CreditDaysChkOn], $BillCreditPeriod As [BillCreditPeriod], $CreditLimit As [CreditLimit]"
                strType = "Ledger"
                WINCER_PF.processThread.Show("Extracting Ledger Masters - Bill-Wise details...Please Wait")
                Dim cnt, rst As Object


                cnt = Nothing
                rst = Nothing
                ' Open ODBC connection
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the running Office process; any failure to
                    ' open is reported as Tally not being open.
                    If IntPtr.Size = 4 Then ' 32 bit machine
                        cnt = CreateObject("ADODB.Connection")
                        cnt.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then '64 bit machine
                        cnt = CreateObject("ADODB.Connection")
                        cnt.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex1 As Exception
                    ' Before exiting, this cleans up the progress display and turns screen
                    ' updating back on, because the method returns from here without reaching the
                    ' later cleanup.
                    httpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim i As Integer
                i = 1
                Try

                    rst = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient, giving a client-side cursor; in the Open call, 1 is
                    ' adOpenKeyset and 3 is adLockOptimistic. The query becomes "Select <field
                    ' list> From Ledger".
                    rst.CursorLocation = 3
                    rst.Open("Select " & strSelect & " From " & strType & "" & "", cnt, 1, 3)
                    Try
                        httpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A query failure happens after the connection is open, so unlike the connect
                    ' failure this path closes the connection before exiting.
                    httpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    If cnt IsNot Nothing Then cnt.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    httpReplace()
                Catch ex As Exception

                End Try
                ' Records the report name in the shared GFName field before the sheet is built.
                GFName = "LM - BillWise"
                ' The new sheet becomes the active sheet, and every step that follows addresses
                ' ActiveSheet, so activating any other sheet in between would send the data and
                ' formatting there.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_BillWise"
                Catch ex As Exception
                    ' Renaming fails when a sheet with that name already exists; the fallback adds
                    ' the current second (at 12:00:37 the candidate is "Mst_LM_BillWise_37") and
                    ' passes it through ListOfSheetNames.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_BillWise_" & Now.Second & "")
                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try


                Dim qt As Excel.QueryTable

                ' The QueryTable is bound directly to the open recordset with its destination at
                ' A1 of the active worksheet.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet
                ' Refresh copies the rows into the sheet, which is why the recordset and
                ' connection can be closed immediately afterwards.
                qt.Refresh()
                rst.Close()
                rst = Nothing
                cnt.Close()
                cnt = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' End(xlToRight) extends the selection from A1 to the last filled cell before
                    ' the first blank, so only header cells lose their "$" here.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' The headers are then overwritten with fixed names, in the same order as the
                    ' aliases in the select list.
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "BillWiseOn"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "InterestOn"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "InterestOnBillwise"
                    Globals.ThisAddIn.Application.Cells(1, 5).Value = "OverrideInterest"
                    Globals.ThisAddIn.Application.Cells(1, 6).Value = "OverRideCreditLimit"
                    Globals.ThisAddIn.Application.Cells(1, 7).Value = "CreditDaysChkOn"
                    Globals.ThisAddIn.Application.Cells(1, 8).Value = "BillCreditPeriod"
                    Globals.ThisAddIn.Application.Cells(1, 9).Value = "CreditLimit"


                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' Selecting row 2 before setting FreezePanes freezes everything above it,
                    ' which keeps the header row visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try

                        ' A2:I2 expanded to entire columns covers columns A to I, the nine fetched
                        ' fields, all of which are left-aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:I2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter applied from A1 spans the contiguous data block around
                            ' it.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try
                        Try
                            Call HormoniseColName()
                            Call HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                ' Normal completion of the extraction ends the progress display here; the flag
                ' conversion below still runs afterwards.
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Columns B to G hold the flag fields from BillWiseOn through CreditDaysChkOn, and
            ' their 0/1 values are shown as No/Yes.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").Select()
            ' xlWhole replaces only cells whose entire content is "0" or "1", so a credit period
            ' of 10 or a value such as 100 is never changed. For example, a BillWiseOn value of 1
            ' becomes Yes and 0 becomes No.
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


        Catch ex As Exception

        End Try
    End Sub
#End Region


End Class
