' Reads the open company's settings from Tally through an ODBC DSN and takes out one value: the
' current financial year's end date, which it writes into three date pickers on the form. A
' late-bound ADODB connection and recordset feed an Excel QueryTable on a new worksheet. That
' sheet's header row is relabelled, and the sheet is turned so each field becomes a labelled row.
' The year-end value in B47 is then read back through the clipboard, and the sheet is deleted.
' Each step depends on the one before: connection, recordset, refresh, transpose, then read. The
' form-level fields EndDate1 and cDs are also written.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools
Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearEnd()

        ' Alerts and screen updating are turned off for the whole run. The Finally block turns
        ' screen updating back on. DisplayAlerts is only set back to True on the paths that reach
        ' the inner sheet-handling block.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' These are typed as Object, so the ADODB members are resolved at run time. No ADO type
        ' library is bound here.
        Dim cn As Object = Nothing
        Dim rs As Object = Nothing

        Try
            Dim Str_SelectStatus As String = Nothing
            Dim Str_FromStatus As String = Nothing

            Str_SelectStatus = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            Str_FromStatus = "StatCompanyOperations"

            Dim query_Table1 As Microsoft.Office.Interop.Excel.QueryTable

            ' Create new connection and recordset objects.
            Try
                ' ODBC DSNs are registered separately for 32-bit and 64-bit processes, so the DSN
                ' name is chosen from the pointer size. If neither branch runs, cn stays Nothing
                ' and the later rs.Open fails into the "Tally is not opened" path.
                If IntPtr.Size = 4 Then

                    ' 32-bit process is running
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then

                    ' 64-bit process is running
                    cn = CreateObject("ADODB.Connection")

                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection fails, the user gets no message. The progress bar is ended,
                ' screen updating comes back, and the procedure returns.
                Call EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try

            Try
                ' HttpReplace is called between steps, and any exception it raises is ignored, so
                ' it can never stop the import.
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' ind is reused later as the row counter of the bottom-up delete loop.
            Dim ind As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset
                ' and adLockOptimistic. The Excel QueryTable then reads the recordset through this
                ' client-side cursor.
                rs.CursorLocation = 3
                ' The $-prefixed field names and aliases are sent exactly as written. Their order
                ' fixes the column order of the sheet, and so the row numbers used later (B1:B3,
                ' B47 and so on).
                rs.Open("Select " & Str_SelectStatus & " from  " & Str_FromStatus & " ", cn, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any failure while opening the recordset is reported as Tally not running or no
                ' company selected. The form then closes before the progress bar ever starts.
                Call HttpReplace()
                Call EndProgressBar()

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()

                Exit Sub
            End Try
            ' The progress bar starts only after the query has succeeded. Every later exit path
            ' calls EndProgressBar.
            Call STartProgressBar()
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active. Every later ActiveSheet, Selection and Cells
            ' reference depends on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' If a sheet named EndYear already exists, renaming fails and the catch adds the
                ' current millisecond as a suffix. If that name is also taken, the error reaches
                ' the outer handler.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' This holds the sheet being built, not the one that was active before. It is the
            ' sheet deleted at the end once its year-end value has been read.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Call Delimiters()
            Catch ex As Exception

            End Try

            'This code is used for fetch the records from Tally Software into excel sheet
            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables
                ' An open ADO Recordset is passed directly as the QueryTable connection, with
                ' results placed from A1. Row 1 gets field headers and each record gets one row
                ' below.
                query_Table1 = .Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            End With

            ' The form-level cDs is reset to an empty DataSet. Nothing in this procedure fills it.
            cDs = New DataSet()

            ' Refresh copies the recordset into the sheet. After this, the recordset and
            ' connection are no longer needed and can be closed.
            query_Table1.Refresh()

            rs.Close()
            cn.Close()
            ' Setting cn to Nothing makes the Finally block skip it. rs stays set but is closed,
            ' so its State of 0 also makes Finally skip it.
            cn = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' This strips any $ left in the header cells, from A1 to the last filled column of
                ' row 1.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:= _
                Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' The 57 labels overwrite row 1 by position. Column k labels the k-th field in the
                ' select list, so the two lists must stay in the same order and count.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Books From"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "VAT Applicable Date"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Company Name"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "Address"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "EMail"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "State Name"
                Globals.ThisAddIn.Application.Cells(1, 9).value = "PIN"
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Phone No"
                Globals.ThisAddIn.Application.Cells(1, 11).value = "Country"
                Globals.ThisAddIn.Application.Cells(1, 12).value = "VAT Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "CST Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Service Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 15).value = "TDS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 16).value = "TCS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 17).value = "Provident Fund  Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 18).value = "Prof. Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 19).value = "ESI Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 20).value = "Service Tax Reg. No."
                Globals.ThisAddIn.Application.Cells(1, 21).value = "Service Tax Assessee Code"
                Globals.ThisAddIn.Application.Cells(1, 22).value = "Service Tax Entity Type"
                Globals.ThisAddIn.Application.Cells(1, 23).value = "Service Tax Major Service"
                Globals.ThisAddIn.Application.Cells(1, 24).value = "Service Tax Division Code"
                Globals.ThisAddIn.Application.Cells(1, 25).value = "Service Tax Division Name"
                Globals.ThisAddIn.Application.Cells(1, 26).value = "Service Tax Range Code"
                Globals.ThisAddIn.Application.Cells(1, 27).value = "Service Tax Range Name"
                Globals.ThisAddIn.Application.Cells(1, 28).value = "Service Tax Commrt. Code"
                Globals.ThisAddIn.Application.Cells(1, 29).value = "Service Tax Commrt. Name"
                Globals.ThisAddIn.Application.Cells(1, 30).value = "Service Tax Premises Code No."
                Globals.ThisAddIn.Application.Cells(1, 31).value = "VAT Dealer Type"
                Globals.ThisAddIn.Application.Cells(1, 32).value = "Connect Name"
                Globals.ThisAddIn.Application.Cells(1, 33).value = "Mobile Numbers"
                Globals.ThisAddIn.Application.Cells(1, 34).value = "Company Number in Tally"
                Globals.ThisAddIn.Application.Cells(1, 35).value = "Statutory Version of Tally"
                Globals.ThisAddIn.Application.Cells(1, 36).value = "VAT Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 37).value = "CST Paymentt Due Date"
                Globals.ThisAddIn.Application.Cells(1, 38).value = "ST Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 39).value = "TDS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 40).value = "TCS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 41).value = "PF Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 42).value = "Prof. Tax Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 43).value = "ESI Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 44).value = "User Account Ids"
                Globals.ThisAddIn.Application.Cells(1, 45).value = "DataBase Name in Tally"
                Globals.ThisAddIn.Application.Cells(1, 46).value = "This Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 47).value = "This Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 48).value = "Previous Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 49).value = "Previous Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 50).value = "This Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 51).value = "This Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 52).value = "Previous Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 53).value = "Previous Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 54).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 55).value = "Address1"
                Globals.ThisAddIn.Application.Cells(1, 56).value = "Address2"
                Globals.ThisAddIn.Application.Cells(1, 57).value = "Address3"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim StartY As Integer
                ' StartY is the first empty row below the data. For example, a header row plus one
                ' record gives UsedRange rows 2, so StartY is 3.
                StartY = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' This selects A1 through the last filled row and column. With one record that is
                ' A1:BE2, which is 2 rows by 57 columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & StartY & "").Select()
                ' The block is pasted transposed at A(StartY). The 2×57 example becomes 57×2 at
                ' A3:B59, with labels in column A and values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' The original rows are removed from the bottom up, so deleting one row does not
                ' shift the next index. In the example, rows 2 then 1 are deleted, which moves the
                ' transposed block up to A1:B57.
                For ind = StartY - 1 To 1 Step -1
                    Dim xRg As Object = Globals.ThisAddIn.Application.ActiveSheet.Cells(ind, 1)
                    xRg.Entirerow.delete()
                Next
                Try
                    ' After the transpose, row n holds field n. These ranges right-align the
                    ' values of rows 1–3, 9, 24, 26, 28, 33–44 and 46–53, extending to the last
                    ' filled column when there is more than one record. Any error here is ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Dim wn As Microsoft.Office.Interop.Excel.Window
                wn = Globals.ThisAddIn.Application.ActiveWindow()
                ' A split at one column with no row split, then FreezePanes, keeps the label
                ' column A fixed while scrolling right.
                wn.SplitColumn = 1
                wn.SplitRow = 0
                wn = Nothing

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Both harmonising calls run before the B47 read, and any error they raise is
                    ' swallowed.
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 is the value of field 47, This Year End Date, for the first record. It
                    ' is given a fixed display format and copied, so the clipboard receives the
                    ' text as shown in that format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try
                Try
                    Dim myTextdata As String = Clipboard.GetText
                    ' EndDate1 keeps the raw clipboard text, not the reformatted string in
                    ' myTextdata.
                    EndDate1 = myTextdata
                    Try
                        myTextdata = Format(CDate(myTextdata), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' All three pickers are set from CDate of that text. If the conversion or any
                    ' assignment throws, the catch skips the remaining pickers and leaves them
                    ' with their earlier values.
                    Dtp_EndDate_Vch.Value = CDate(EndDate1)
                    Dtp_EndDate_Ext.Value = CDate(EndDate1)
                    Dtp_EndDate.Value = CDate(EndDate1)

                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The finished sheet is only needed for this one value, so it is deleted.
                    ' Alerts are off, so no confirmation prompt appears. If looking the sheet up
                    ' by its current name fails, it is deleted through the saved object instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the sheet-processing block ends the progress bar and turns
                ' alerts back on. The sheet may stay in the workbook and the pickers may be left
                ' unchanged.
                Call EndProgressBar()

                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
            ' This is reached on both the success path and the handled-error path of the inner
            ' block. EndProgressBar may therefore run twice when that block fails.
            Call EndProgressBar()
        Catch ex As Exception
            ' Any error outside the inner blocks, such as the QueryTable add or refresh failing,
            ' only ends the progress bar. The Finally block below still runs.
            Call EndProgressBar()
        Finally
            ' Closes what an error left open and turns screen updating back on on every path.
            If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
            ' Only a connection that is still open is closed here. A failed connection or the
            ' success path's Nothing assignment leaves nothing for this line to do.
            If cn IsNot Nothing AndAlso cn.State <> 0 Then cn.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
