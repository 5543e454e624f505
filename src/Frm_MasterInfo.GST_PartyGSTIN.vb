' Copies every Tally ledger that has a party GSTIN into a new Excel worksheet and then formats it
' as a report. The ODBC data source is picked to match the bitness of the host process, and a
' query over the Ledger table is opened into an ADO recordset. That recordset is handed to an
' Excel QueryTable anchored at A1, and the connection is closed once the refresh is done. The
' header row is then overwritten with fixed captions, and the routine sets alignment, number
' style, frozen panes and an AutoFilter. Failures while connecting show a "Tally is not opened"
' message and leave the routine early.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports PRISAREX_PF
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub GST_PartyGSTIN()
        ' Screen updating and alerts are switched off before sheets are added and renamed, so
        ' Excel neither redraws each step nor prompts the user during the run.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Errors after the connection step end the routine with a message to the user.
        Try
            Try
                Dim ColumnNames As String = Nothing
                Dim TallyInfo As String = Nothing
                Dim TableName As String = Nothing

                ' The order of these sixteen aliased fields fixes the sheet columns A to P. The
                ' captions written later and the A:N and O:P formatting depend on that order, so a
                ' field added or moved here needs matching changes below.
                ColumnNames = "$Name as [Ledger Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $MailingName as [Address], $LedStateName as [State], $CountryName as [Country], $GSTApplicable as [GST Applicable], $GSTRegistrationType as [GST Registration Type], $GSTType as [GST Type], $PartyGSTIN as [Party GSTIN], $GSTDutyHead as [GST Duty Head], $GSTTypeofSupply as [GST Type of Supply], $GSTNatureofSupply as [GST Nature of Supply], $GSTAppropriateTo as [GST Appropriate To],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance] "
                TableName = "Ledger" 'Table Name
                processThread.Show("Extracting Party GSTIN details...Please Wait")
                Dim Qt As QueryTable
                Dim cn As Object = Nothing
                Dim rs As Object = Nothing
                Dim GetRows As Integer = 1
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC drivers are
                ' bitness-specific, so a 32-bit Excel host uses TallyODBC_9000 and a 64-bit host
                ' uses TallyODBC64_9000.
                If IntPtr.Size = 4 Then
                    Try
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                ElseIf IntPtr.Size = 8 Then
                    Try
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                End If
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' 3 is the ADO value for a client-side cursor. With it the whole result is
                    ' fetched into the recordset, which the QueryTable then reads.
                    rs.CursorLocation = 3
                    ' The arguments 1 and 3 are the ADO keyset cursor type and optimistic lock
                    ' type. The Where clause keeps only ledgers whose PartyGSTIN is set, so
                    ' parties without a GSTIN never reach the sheet.
                    rs.Open("Select " + ColumnNames + " From  " + TableName + " Where $PartyGSTIN Not Null", cn, 1, 3)
                    Try
                        HttpReplace()
                    Catch exr As Exception
                    End Try
                Catch exh As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch exs As Exception
                End Try
                GFName = "GST Related Ledgers"
                ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference in
                ' this routine points at it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_GST_Related_Ledgers"
                Catch exa As Exception
                    ' A sheet with this name may already exist. In that case the current second is
                    ' added to the name, e.g. "Mst_GST_Related_Ledgers_37", counting up while taken.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_GST_Related_Ledgers" & "_" & Now.Second)
                End Try
                Try
                    Delimiters()
                Catch ExS As Exception
                End Try
                Try
                    ' Worksheets(ActiveSheet.index) is the sheet that was just added. Passing the
                    ' recordset as Connection lets Excel lay the rows out from A1 down without
                    ' looping over them in code.
                    Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(
                      Connection:=rs,
                      Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    Qt.Refresh()
                Finally
                    ' Once the QueryTable has copied the data, or failed to, the connection is no
                    ' longer needed.
                    cn.Close()
                    cn = Nothing
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    'Manage Sheet
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' From A1 the selection is extended right to the last filled header cell, so
                    ' the Replace below only touches the header row and never data values that
                    ' contain "$".
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                  :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' The sixteen captions are written in the same order as ColumnNames, whatever
                    ' header text the QueryTable produced.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Ledger Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Address"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "State"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Country"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "GST Applicable"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "GST Registration Type"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "GST Type"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Party GSTIN"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "GST Duty Head"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "GST Type of Supply"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "GST Nature of Supply"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "GST Appropriate To"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Closing Balance"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ' Left alignment is applied to the whole used range first. Row 1 is centred
                    ' afterwards, so that step has to stay after these lines or the header would
                    ' end up left-aligned too.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes puts the split above it, so the
                    ' header row stays in view while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow().HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' Columns are autofitted again because the bold header is wider than the text
                    ' measured by the first autofit.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                    Try
                        ' Columns A to N hold the text fields and are left-aligned. Columns O and
                        ' P hold the opening and closing balances, which are the 15th and 16th
                        ' fields, so they are right-aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:N2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("O2:P2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select()
                            ' The Comma style adds thousands separators to the two balance
                            ' columns. Like the other small steps below, any error here is ignored
                            ' so the rest of the formatting still runs.
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter is started from A1, so Excel applies it to the contiguous
                            ' block that begins at the header row.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                ' On the normal path the progress display is closed here, after all formatting is
                ' done.
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch ex As Exception
        End Try

    End Sub

End Class
