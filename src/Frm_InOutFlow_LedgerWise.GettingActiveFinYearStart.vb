' Reads company settings from an ODBC data source over ADO into a scratch Excel worksheet, to find
' the current financial year's start date and put it on the form. The method opens a connection
' and a recordset, and a QueryTable pours the recordset onto a new sheet. The data is then
' transposed so each field becomes a row under a readable label in column A. The value for "This
' Year Begin Date" is taken from the clipboard into the fields StartDate1 and Mon_Year and the
' controls Ext_StrDate and Txt_StartingPeriod1. The scratch sheet is then deleted, and the Finally
' block turns Excel alerts and screen updating back on on every exit path, including the early
' Exit Sub returns.
Imports System.Management
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports System
Imports System.Data.OleDb

Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.IO.Path
Imports System.Security.Principal
Imports System.ComponentModel.DataAnnotations
Imports System.Management.Instrumentation
Imports System.Linq
Imports System.Linq.Expressions
Imports System.Web
Imports System.Dynamic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ServiceProcess


Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

#Region "Import from Editor 1"


    ''' <summary>
    ''' Nothing is returned: the results are the side effects on form fields and controls. The call
    ''' also overwrites the user's clipboard, because the date is read back through a copy.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' These are switched off so that sheet deletion raises no confirmation prompt and the many
        ' Select calls do not repaint. The outer Finally restores both settings.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim ADOConnect As Object = Nothing
        Try


            Dim FieldNames As String = vbNullString
            Dim TableNames As String = vbNullString
            ' The order of this select list fixes the column order of the query result, so it also
            ' fixes the header labels written later and the row numbers used after the transpose.
            ' There are 57 fields, and field n ends up in row n, so "This Year Begin Date" lands
            ' in row 46.
            FieldNames = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName," &
                             "$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period]," &
                             "$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period]," &
                             "$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name]," &
                             "$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date]," &
                             "$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name]," &
                             "$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date]," &
                             "$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            ' This single table supplies every field in the select list.
            TableNames = "StatCompanyOperations"

            'Start Connection
            Dim ADORecordset As Object = Nothing
            Try
                ' ODBC DSNs are registered per bitness, so a 32-bit process (4-byte pointers) must
                ' use the 32-bit DSN and a 64-bit process must use the 64-bit one.
                If IntPtr.Size = 4 Then
                    ADOConnect = CreateObject("ADODB.Connection")
                    ADOConnect.Open("DSN=TallyODBC_9000;")
                Else
                    If IntPtr.Size = 8 Then
                        ADOConnect = CreateObject("ADODB.Connection")
                        ADOConnect.Open("DSN=TallyODBC64_9000;")
                    End If
                End If
            Catch ex As Exception
                ' If the data source cannot be opened, the method leaves without creating a sheet.
                ' The Finally block still resets alerts and screen updating.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Any error from this helper is ignored, so a failure here never stops the import.
                HttpReplace()
            Catch ex As Exception
            End Try


            Dim i As Integer = 1
            Try


                ADORecordset = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 asks ADO for a client-side cursor. The Open arguments 1 and 3
                ' are the keyset cursor type and optimistic locking. The whole result is buffered
                ' on the client before Excel reads it.
                ADORecordset.CursorLocation = 3
                ADORecordset.Open("Select " & FieldNames & " from  " & TableNames & " ", ADOConnect, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try


            Catch ex As Exception
                ' If the query fails, an open connection (State other than 0, the closed state) is
                ' released before the early exit.
                If ADOConnect IsNot Nothing AndAlso ADOConnect.State <> 0 Then ADOConnect.Close()
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try


            ' The new sheet becomes the active sheet, and every later ActiveSheet reference
            ' depends on that until the sheet is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' If the name is taken, for example by a sheet left from an earlier run, a
                ' millisecond suffix makes a new name. This can still collide, and such a clash is
                ' not caught here.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' This reference is kept so the scratch sheet can be deleted at the end or in the
            ' error path, even after it has been renamed or the selection has moved.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The recordset itself is the QueryTable connection, so no connection string is
            ' needed. The Index lookup resolves to the newly added active sheet, with output
            ' starting at A1.
            Dim cQT As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ADORecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' This resets the form-level cDs to an empty DataSet. Nothing in this method fills it.
            cDs = New DataSet
            ' Refresh copies the recordset onto the sheet: a header row made from the column
            ' names, then one row per record.
            cQT.Refresh()

            ' The connection is closed only after Refresh, because the QueryTable reads through
            ' the open recordset.
            ADOConnect.Close()
            ADOConnect = Nothing
            Try


                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' This strips any leftover "$" prefix from headers that had no alias. The
                ' assignments that follow then set all 57 headers explicitly, by position.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Each label must stay in step with the select list order. Adding, removing or
                ' reordering a field means changing these numbers and the row numbers used after
                ' the transpose.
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

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim LastRow As Integer
                ' Rows in use plus one gives the first free row, which is where the transposed
                ' copy goes. With one record the used range is 2 rows (header and data), so
                ' LastRow is 3.
                LastRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The block starting at A1 is extended down and then right, so it covers every
                ' record and all 57 columns. The End jumps stop at the first blank cell, so a
                ' fully blank column would cut the block short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(LastRow)).Select()
                ' This transposes the block. With one record, A1:BE2 becomes A3:B59, with the
                ' labels in column A and each record in its own column from B onward.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' This deletes every original row, which moves the transposed block up to row 1.
                ' In the example, rows 2 and then 1 are deleted, leaving the data in A1:B57. Going
                ' from the bottom up means each deletion hits a row that has not yet been shifted.
                For i = LastRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                Try
                    ' The row numbers here are field positions from the select list: rows 1 to 3
                    ' are the opening dates, 9 is the PIN and 46 to 53 are the year and quarter
                    ' dates. End(xlToRight) stretches each selection across all record columns.
                    ' Alignment failures are ignored because the formatting is cosmetic.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splitting after column 1 with no row split, then freezing, keeps the label
                ' column visible while scrolling across the record columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                Try
                    ' Errors from these helpers are swallowed so that the date extraction below
                    ' still runs.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' B46 holds "This Year Begin Date" for the first record. A fixed display
                    ' format is applied so that the text copied to the clipboard has a known
                    ' shape, and CDate can parse it.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try
                Try

                    ' The copied cell comes back as its displayed text, not as a date value.
                    Dim StartDate As String = Clipboard.GetText
                    ' StartDate1 keeps the raw clipboard text, and this is what feeds Ext_StrDate
                    ' later.
                    StartDate1 = StartDate
                    Try
                        ' If the text parses, it is rewritten as day-month-year. If it does not,
                        ' StartDate keeps the raw clipboard text and the lines below work on that.
                        StartDate = Format(CDate(StartDate), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' In the dd-MM-yyyy form the last four characters are the year. Text shorter
                    ' than four characters makes Substring throw, which the surrounding Catch
                    ' absorbs, leaving both controls unchanged.
                    Mon_Year = StartDate.Substring(StartDate.Length - 4)

                    ' If the raw text cannot be converted to a date, the exception skips the next
                    ' line, so Txt_StartingPeriod1 is updated only when Ext_StrDate is.
                    Ext_StrDate.Value = CDate(StartDate1)
                    Txt_StartingPeriod1.Text = StartDate
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is looked up by the reference's current name, so a rename by the
                    ' helpers above does not matter. If that lookup fails, the object is deleted
                    ' directly. Alerts are off, so Excel asks for no confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch ex As Exception

                ' On any failure while shaping the sheet, the progress bar is ended and the
                ' scratch sheet is removed, so no half-built sheet stays in the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    objTempSheet.delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This is reached on both the success path and the recovered-error path of the inner
            ' block.
            EndProgressBar()
        Catch ex As Exception

            ' This catches failures outside the inner blocks, such as the sheet add or the
            ' QueryTable refresh. The connection may still be open at that point, so it is closed
            ' here.
            If ADOConnect IsNot Nothing AndAlso ADOConnect.State <> 0 Then ADOConnect.Close()
            EndProgressBar()
        Finally
            ' This runs on every exit, including the early Exit Sub returns, so Excel never stays
            ' with alerts or screen updating switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

#End Region

End Class
