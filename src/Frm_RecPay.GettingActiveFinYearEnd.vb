' Reads the active company's record from Tally through an ODBC data source into a scratch
' worksheet, reshapes it, and uses its "This Year End Date" value to set the form's end-date
' picker. GettingActiveFinYearEnd opens an ADO connection and recordset and hands the recordset to
' an Excel QueryTable. It then relabels the 57 columns and transposes the block so each field sits
' on its own row. Finally it reads cell B47 back through the clipboard. On the normal path the
' scratch sheet is deleted before returning, and the Finally block restores Excel's alert and
' screen-updating flags on every exit, including the early Exit Sub branches.
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Resources
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Management
Partial Public Class Frm_RecPay
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Loads the company fields into a temporary sheet and sets Dtp_EndDate from the transposed row
    ''' 47. All sheet work goes through ActiveSheet and Selection, so it relies on the sheet added
    ''' at the start staying active throughout.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts and screen updating stay off for the whole method so that sheet deletion raises
        ' no prompt and the reshaping steps are not redrawn; the Finally block turns both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both are late-bound COM objects declared outside the Try so that the Finally block can
        ' still see and close them whichever branch exits.
        Dim cn = Nothing
        Dim cnt = Nothing
        Try
            Dim fldSrs As String = Nothing
            Dim tblSrs As String = Nothing
            ' The field order here fixes the column order of the result, and the header labels at
            ' columns 1 to 57 and the row numbers used after transposition (B1:B3, B9, B47 and so
            ' on) all depend on it. Adding, removing or reordering a field shifts every one of
            ' those positions. Fields without an alias come back with a leading "$" in their
            ' column name, which is stripped later.
            fldSrs = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            tblSrs = "StatCompanyOperations"
            Dim qt As Excel.QueryTable
            Dim i As Integer
            Dim pt As String = Nothing
            Dim tmpSheetName As String = "EndYear"
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the Excel process hosting the add-in, since a process can
                ' only load an ODBC driver of its own bitness.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends the progress bar and leaves; the outer Finally still
                ' runs and restores both Excel flags.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch

            End Try
            ' i is only reused later as the row counter of the delete loop.
            i = 1
            Try
                cnt = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic; with a client-side cursor the whole result set is fetched into
                ' the recordset before the QueryTable reads it.
                cnt.CursorLocation = 3
                cnt.Open("Select " & fldSrs & " from  " & tblSrs & " ", cn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch

                End Try
            Catch ex1 As Exception

                ' Any failure of the query is reported as Tally not running or no company
                ' selected, and the form is closed; the Finally block still closes whatever did
                ' open.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try

            GlobalVariable1.STartProgressBar()

            Try
                GlobalVariable1.HttpReplace()
            Catch

            End Try
            ' Sheets.Add makes the new sheet the active one, which every later ActiveSheet
            ' reference relies on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws when a sheet called "EndYear" already exists; the fallback
                ' appends the current millisecond (0 to 999), giving a name such as "EndYear_417".
                ' tmpSheetName keeps whichever name was used so that the later deletion finds the
                ' right sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                tmpSheetName = "EndYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = tmpSheetName
            End Try


            Try
                GlobalVariable1.Delimiters()
            Catch
            End Try

            ' The QueryTable is bound to the open recordset with its top-left at A1; Refresh
            ' writes the header row and data rows onto the sheet, after which the connection is no
            ' longer needed.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cnt, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qt.Refresh()

            cn.Close()
            ' Setting cn to Nothing makes the Finally block skip a second Close on this
            ' connection.
            cn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects the header row from A1 to the last contiguous filled cell and removes
                ' every "$" left in the field names.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The labels are written by position and overwrite the query's column names, one
                ' per field in the same order as the select list; for example column 47 is "This
                ' Year End Date", which becomes row 47 after the transposition below.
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

                ' FinRwIndx is the first empty row below the data. With a header and one record
                ' the used range has 2 rows, so FinRwIndx is 3.
                Dim FinRwIndx As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count() + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection from A1 down and then right to cover the whole contiguous
                ' block before copying it.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & FinRwIndx & "").Select()
                ' Pastes the block transposed below the original, so labels run down column A and
                ' each record becomes a column. In the one-record example, A1:BE2 lands as A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)


                ' Deletes the original rows from the bottom up so the row index being deleted
                ' always belongs to the original block. In the example, rows 2 then 1 go, and the
                ' transposed block moves up to A1:B57.
                For i = FinRwIndx - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                Try
                    ' Right-aligns the value cells of the date and code rows: 1 to 3 are the
                    ' starting, books and VAT dates, 9 is the PIN, 24, 26 and 28 are service-tax
                    ' codes, 33 to 44 run from mobile numbers to user account ids, and 46 to 53
                    ' are the year and quarter dates. End(xlToRight) widens each range across all
                    ' value columns when more than one record came back; a formatting error is
                    ' swallowed so it cannot abort the read.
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
                ' Splitting after column 1 and freezing keeps the label column visible while
                ' scrolling across the value columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Errors from these calls are ignored so they cannot stop the end date from
                    ' being read.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 holds "This Year End Date" of the first record. It is given a fixed
                    ' month-day-year format and copied, so the clipboard receives the cell's
                    ' displayed text in that format rather than its stored value.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    ' EndDate1 keeps the raw clipboard text, and CDate parses it for the date
                    ' picker. If the clipboard holds no parseable date, the exception is swallowed
                    ' and the picker keeps its previous value.
                    pt = Windows.Forms.Clipboard.GetText()
                    EndDate1 = pt
                    Try
                        pt = Format(CDate(pt), "dd-MM-yyyy")


                    Catch ex As Exception

                    End Try
                    Dtp_EndDate.Value = CDate(EndDate1)

                Catch ex As Exception

                End Try

                ' A1 is selected again before the scratch sheet is removed.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' DisplayAlerts is off so Excel asks no confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tmpSheetName).delete()
                Catch ex As Exception

                    ' The deletion is tried a second time; if it fails again, the exception
                    ' reaches the outer Catch below, which tries once more.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tmpSheetName).delete()

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any error during the reshaping ends the progress bar and attempts to remove the
                ' scratch sheet, ignoring errors from that attempt, then turns alerts back on.
                GlobalVariable1.EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tmpSheetName).delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Normal completion: the end date has been read and the scratch sheet deleted.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Errors raised before the reshaping block, such as during sheet creation or the
            ' QueryTable refresh, only end the progress bar here; this branch does no sheet
            ' cleanup.
            GlobalVariable1.EndProgressBar()
        Finally
            Try
                ' In ADO, State 0 means closed, so only objects still open are closed, and errors
                ' from closing are ignored so the Excel flags below are always restored.
                If cnt IsNot Nothing AndAlso cnt.State <> 0 Then cnt.Close()
            Catch ex As Exception
            End Try
            Try
                If cn IsNot Nothing AndAlso cn.State <> 0 Then cn.Close()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

End Class
