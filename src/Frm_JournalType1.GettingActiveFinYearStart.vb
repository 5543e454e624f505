' Reads one company record from an ODBC data source and uses a temporary worksheet to set the
' start-date picker from it. It opens an ADODB connection and recordset, and a QueryTable pours
' the recordset into a new sheet at A1. That sheet gets fixed labels and formatting and is
' transposed, so each field becomes a row with its label in column A and its value in column B.
' The "This Year Begin Date" value, in row 46 after the transpose, goes through the clipboard into
' StartDate1 and Dtp_StartDate_Ext. The sheet is then deleted, and the outer Finally restores
' Excel's alert and screen-updating flags on every exit path.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports WINCER_Tab.CustomTabControl
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web
Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearStart()
        ' Both flags are switched off for the whole run; the outer Finally turns them back on even
        ' after an early Exit Sub, because VB runs Finally blocks on Exit Sub.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim acolumns As String = Nothing
            Dim afrom As String = Nothing
            ' The order of these 57 select items fixes the column order of the query result. The
            ' header labels written later, and the row numbers used for right-alignment and for
            ' reading the date, all depend on that order. Reordering or inserting a field here
            ' means renumbering those steps.
            acolumns = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            afrom = "StatCompanyOperations"

            Dim ocn1 As Object = Nothing
            Dim rssource As Object = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name matches the bitness of the hosting Excel process.
                If IntPtr.Size = 4 Then
                    ocn1 = CreateObject("ADODB.Connection")
                    ocn1.Open("DSN=TallyODBC_9000;")
                Else
                    If IntPtr.Size = 8 Then
                        ocn1 = CreateObject("ADODB.Connection")
                        ocn1.Open("DSN=TallyODBC64_9000;")
                    End If
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the progress bar is ended and the method
                ' leaves before any sheet is created.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any failure of HttpReplace is swallowed here and at each later call, so it never
                ' stops the import.
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim RowsArr As Integer = 1
            Try
                rssource = CreateObject("ADODB.Recordset")
                ' A client-side cursor loads the result set into local memory, which lets the
                ' QueryTable read it after the open.
                rssource.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rssource.Open("Select " & acolumns & " from  " & afrom & " ", ocn1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' If the query fails, the open connection is closed before leaving; no worksheet
                ' exists yet, so there is nothing else to undo.
                HttpReplace()
                ocn1.Close()
                EndProgressBar()
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            With Globals.ThisAddIn.Application.ActiveWorkbook
                .Sheets.Add()
            End With
            ' The actual sheet name is kept in this variable because both cleanup paths delete the
            ' sheet by name, and that name may have a suffix.
            Dim startYearSheetName As String = "StartYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' Renaming fails when a "StartYear" sheet already exists. The fallback appends the
                ' current millisecond (0–999), for example "StartYear_437".
                startYearSheetName = "StartYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = startYearSheetName
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound to the recordset with its output anchored at A1. The later
            ' transpose arithmetic relies on the used range starting in row 1.
            Dim qt As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rssource, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' cDs is replaced with a fresh empty DataSet before the refresh.
            cDs = New DataSet()

            Try
                ' Refresh is the step that actually copies the recordset rows into the sheet. On
                ' failure, the recordset, the connection and the half-built sheet are all removed.
                qt.Refresh()
            Catch ex As Exception
                rssource.Close()
                ocn1.Close()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(startYearSheetName).delete
                EndProgressBar()
                Exit Sub
            End Try
            ' The data now lives in the sheet, so the recordset and connection are closed here on
            ' the success path.
            rssource.Close()
            ocn1.Close()
            ocn1 = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' The selection runs from A1 rightward to the last contiguous filled header
                    ' cell.
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                End With

                ' Strips every "$" from the header cells, such as those of unaliased fields like
                ' $Name. The fixed labels below then overwrite all 57 header cells.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                ' The labels are written in the same order as the select list, one per column from
                ' 1 to 57. Column 46 is "This Year Begin Date", the value read back later.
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
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim srowcharge As Integer
                ' The paste target is the first free row below the query output. For example, one
                ' header row plus one data row gives a used range of 2 rows, so the value is 3.
                srowcharge = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                With Globals.ThisAddIn.Application.ActiveSheet
                    ' The selection grows from A1 down and then right, covering the whole
                    ' header-plus-data block that is about to be copied.
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                End With

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                End With
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & srowcharge & "").Select
                ' The block is pasted transposed. Each original column becomes a row, with its
                ' label in column A and its value in column B. With the example above, 57 columns
                ' × 2 rows become rows 3–59 × 2 columns.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Rows are deleted from the bottom of the original block up to row 1, so the
                ' transposed copy slides up to start at A1. In the example, rows 2 and then 1 go,
                ' and row 46 ends up holding "This Year Begin Date". Deleting bottom-up keeps the
                ' indices of the rows still to be deleted unchanged.
                For i = srowcharge - 1 To 1 Step -1

                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Cells(i, 1).Entirerow.delete
                    End With

                Next
                Try
                    ' After the transpose, row numbers equal the original column numbers. Rows
                    ' 1–3, 9, 24, 26, 28, 33–44 and 46–53 are the date, PIN, code, number and
                    ' period-date fields, and their value cells are right-aligned from column B
                    ' rightward.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With

                    ' Any failure in the alignment block is ignored, so a formatting problem does
                    ' not stop the date from being read.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                With Globals.ThisAddIn.Application.ActiveWindow
                    ' A split after column 1 with no row split, followed by FreezePanes, keeps the
                    ' label column A visible while scrolling sideways.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' These two calls run inside an empty catch, so if either fails the date is
                    ' still read.
                    HormoniseColName()
                    HormoniseWorksheetName()

                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    ' B46 holds the "This Year Begin Date" value. Giving it the MMM-dd-yyyy format
                    ' before copying fixes the text that lands on the clipboard, because a cell
                    ' copy puts its displayed text there.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    ' The clipboard text is the formatted display of B46. It is stored in
                    ' StartDate1 exactly as copied.
                    Dim tempStartDate As String = Windows.Forms.Clipboard.GetText()
                    StartDate1 = tempStartDate
                    Try
                        ' Only the local variable is reformatted to dd-MM-yyyy; StartDate1 and the
                        ' picker below do not use this result.
                        tempStartDate = Format(CDate(tempStartDate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' The picker value comes from parsing StartDate1 with CDate. A blank or
                    ' unparseable clipboard text throws and is swallowed, leaving the picker
                    ' unchanged.
                    Dtp_StartDate_Ext.Value = CDate(StartDate1)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try

                    ' Alerts are off so the sheet is deleted without a confirmation prompt. After
                    ' this, nothing of the import stays in the workbook; only StartDate1 and the
                    ' picker keep the result.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(startYearSheetName).delete
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure anywhere in the formatting block ends the progress bar and skips the
                ' remaining steps, including the sheet deletion and the date read.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
        Finally
            ' This runs on every path, including each early Exit Sub, so Excel is never left with
            ' alerts or screen updating switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
End Class
