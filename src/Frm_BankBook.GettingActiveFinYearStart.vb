' Reads the company record from the ODBC source table StatCompanyOperations, lays it out on a
' temporary worksheet, and puts the current financial year's begin date into the form's
' starting-period text box. GettingActiveFinYearStart opens an ADODB connection and recordset and
' pours the recordset into a new sheet through a QueryTable. It then renames the headers and
' transposes the table so the labels run down column A. It reads cell B46 through the clipboard
' into StartDate1 and Txt_StartingPeriod, then deletes the sheet. Excel alerts and screen updating
' are off for the run, and every exit path turns them back on and ends the progress bar that
' GlobalVariable1 started.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Data
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.VisualBasic.Devices
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            Return Globals.ThisAddIn
        End Get
    End Property

    ''' <summary>
    ''' Takes no input and returns nothing. Its results are the StartDate1 field and the text of
    ''' Txt_StartingPeriod, both left unchanged when any step before the date read fails.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts are off so the later paste and sheet delete run without confirmation prompts.
        ' Screen updating is off so the many Select calls below do not redraw the window.
        ThisAddIn.Application.DisplayAlerts = False
        ThisAddIn.Application.ScreenUpdating = False
        Dim cCn As Object = Nothing
        Try
            Dim TQry As String = Nothing
            Dim CQry As String = Nothing
            ' These are the 57 fields to read, most with an alias. The aliases are overwritten
            ' later by fixed labels set by position, so this order must match the 57 labels below
            ' and the B-cell addresses used after transposing, such as B46 for the 46th field.
            TQry = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            CQry = "StatCompanyOperations"
            GlobalVariable1.STartProgressBar()
            Dim cQt As Excel.QueryTable
            Dim cRs As Object = Nothing
            Dim i As Integer
            Try
                ' The DSN is picked by process bitness. IntPtr.Size is 4 in a 32-bit Excel process
                ' and 8 in a 64-bit one, and each must use a DSN set up for a driver of the same
                ' bitness.
                If IntPtr.Size = 4 Then
                    cCn = CreateObject("ADODB.Connection")
                    cCn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cCn = CreateObject("ADODB.Connection")
                    cCn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ThisAddIn.Application.ScreenUpdating = True
                ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            i = 1
            Try
                cRs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is the ADO client-side cursor, and the 1 and 3 passed to Open
                ' are the keyset cursor type and the optimistic lock type.
                cRs.CursorLocation = 3
                cRs.Open("Select " & TQry & " from  " & CQry & " ", cCn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                Try
                    If cCn IsNot Nothing Then cCn.Close()
                Catch ex2 As Exception
                End Try
                ThisAddIn.Application.DisplayAlerts = True
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active, and every later step reaches it only as
            ' ActiveSheet. Nothing between here and the final delete may activate another sheet.
            ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim TmpSheetName As String = "StartYear"
            ' Renaming throws if a sheet called StartYear already exists. The fallback appends the
            ' current millisecond (0 to 999), e.g. StartYear_417. TmpSheetName keeps whichever
            ' name was applied, for the delete at the end.
            Try
                ThisAddIn.Application.ActiveSheet.Name = TmpSheetName
            Catch ex As Exception
                TmpSheetName = "StartYear" & "_" & Now.Millisecond
                ThisAddIn.Application.ActiveSheet.Name = TmpSheetName
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable writes the field names in row 1 and one row per record below,
            ' starting at A1. Refresh is what fills the cells, so the connection may only be
            ' closed after it.
            cQt = ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=cRs, Destination:=ThisAddIn.Application.ActiveSheet.Range("A1"))
            GlobalVariable1.cDs = New DataSet
            cQt.Refresh()
            cCn.Close()
            cCn = Nothing


            Try
                ThisAddIn.Application.DisplayAlerts = False
                ' Strips any $ left in the header row, such as from fields read without an alias.
                ' The labels written next replace all 57 headers by position anyway.
                ThisAddIn.Application.Cells(1, 1).select()
                ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Column n gets the label for the nth field of TQry. After the transpose below,
                ' that label lands in cell An and its value in Bn.
                ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                ThisAddIn.Application.Cells(1, 2).value = "Books From"
                ThisAddIn.Application.Cells(1, 3).value = "VAT Applicable Date"
                ThisAddIn.Application.Cells(1, 4).value = "Name"
                ThisAddIn.Application.Cells(1, 5).value = "Company Name"
                ThisAddIn.Application.Cells(1, 6).value = "Address"
                ThisAddIn.Application.Cells(1, 7).value = "EMail"
                ThisAddIn.Application.Cells(1, 8).value = "State Name"
                ThisAddIn.Application.Cells(1, 9).value = "PIN"
                ThisAddIn.Application.Cells(1, 10).value = "Phone No"
                ThisAddIn.Application.Cells(1, 11).value = "Country"
                ThisAddIn.Application.Cells(1, 12).value = "VAT Paymentt Period"
                ThisAddIn.Application.Cells(1, 13).value = "CST Paymentt Period"
                ThisAddIn.Application.Cells(1, 14).value = "Service Tax Payment Period"
                ThisAddIn.Application.Cells(1, 15).value = "TDS Payment Period"
                ThisAddIn.Application.Cells(1, 16).value = "TCS Payment Period"
                ThisAddIn.Application.Cells(1, 17).value = "Provident Fund  Payment Period"
                ThisAddIn.Application.Cells(1, 18).value = "Prof. Tax Payment Period"
                ThisAddIn.Application.Cells(1, 19).value = "ESI Payment Period"
                ThisAddIn.Application.Cells(1, 20).value = "Service Tax Reg. No."
                ThisAddIn.Application.Cells(1, 21).value = "Service Tax Assessee Code"
                ThisAddIn.Application.Cells(1, 22).value = "Service Tax Entity Type"
                ThisAddIn.Application.Cells(1, 23).value = "Service Tax Major Service"
                ThisAddIn.Application.Cells(1, 24).value = "Service Tax Division Code"
                ThisAddIn.Application.Cells(1, 25).value = "Service Tax Division Name"
                ThisAddIn.Application.Cells(1, 26).value = "Service Tax Range Code"
                ThisAddIn.Application.Cells(1, 27).value = "Service Tax Range Name"
                ThisAddIn.Application.Cells(1, 28).value = "Service Tax Commrt. Code"
                ThisAddIn.Application.Cells(1, 29).value = "Service Tax Commrt. Name"
                ThisAddIn.Application.Cells(1, 30).value = "Service Tax Premises Code No."
                ThisAddIn.Application.Cells(1, 31).value = "VAT Dealer Type"
                ThisAddIn.Application.Cells(1, 32).value = "Connect Name"
                ThisAddIn.Application.Cells(1, 33).value = "Mobile Numbers"
                ThisAddIn.Application.Cells(1, 34).value = "Company Number in Tally"
                ThisAddIn.Application.Cells(1, 35).value = "Statutory Version of Tally"
                ThisAddIn.Application.Cells(1, 36).value = "VAT Payment Due Date"
                ThisAddIn.Application.Cells(1, 37).value = "CST Paymentt Due Date"
                ThisAddIn.Application.Cells(1, 38).value = "ST Payment Due Date"
                ThisAddIn.Application.Cells(1, 39).value = "TDS Payment Due Date"
                ThisAddIn.Application.Cells(1, 40).value = "TCS Payment Due Date"
                ThisAddIn.Application.Cells(1, 41).value = "PF Payment Due Date"
                ThisAddIn.Application.Cells(1, 42).value = "Prof. Tax Payment Due Date"
                ThisAddIn.Application.Cells(1, 43).value = "ESI Payment Due Date"
                ThisAddIn.Application.Cells(1, 44).value = "User Account Ids"
                ThisAddIn.Application.Cells(1, 45).value = "DataBase Name in Tally"
                ThisAddIn.Application.Cells(1, 46).value = "This Year Begin Date"
                ThisAddIn.Application.Cells(1, 47).value = "This Year End Date"
                ThisAddIn.Application.Cells(1, 48).value = "Previous Year Begin Date"
                ThisAddIn.Application.Cells(1, 49).value = "Previous Year End Date"
                ThisAddIn.Application.Cells(1, 50).value = "This Quarter Begin Date"
                ThisAddIn.Application.Cells(1, 51).value = "This Quarter End Date"
                ThisAddIn.Application.Cells(1, 52).value = "Previous Quarter Begin Date"
                ThisAddIn.Application.Cells(1, 53).value = "Previous Quarter End Date"
                ThisAddIn.Application.Cells(1, 54).value = "Name"
                ThisAddIn.Application.Cells(1, 55).value = "Address1"
                ThisAddIn.Application.Cells(1, 56).value = "Address2"
                ThisAddIn.Application.Cells(1, 57).value = "Address3"
                ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ThisAddIn.Application.ActiveSheet.columns.autofit
                ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim row As Integer
                ' Transposes the table so each field becomes a row. With one company record the
                ' used range is rows 1 to 2, so row is 3. A1 extended down and right covers A1:BE2
                ' when A2 and the header cells are filled. That block is pasted transposed at A3
                ' as 57 rows by 2 columns (A3:B59).
                row = ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ThisAddIn.Application.Selection.Copy
                ThisAddIn.Application.ActiveSheet.Range("A" & row & "").Select
                ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deletes the original rows from row-1 upward (rows 2 then 1 in the example). This
                ' moves the transposed block up to A1:B57, with labels in column A and values in
                ' column B. Working bottom-up keeps each remaining index pointing at one of the
                ' original rows.
                For i = row - 1 To 1 Step -1
                    ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next i
                ' These addresses rely on the transposed layout, where row n holds field n. B1:B3
                ' are the Starting From, Books From and VAT Applicable Date values, and B46:B53
                ' are the year and quarter begin and end dates. Any failure while aligning is
                ' ignored.
                Try
                    ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try
                ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' SplitColumn 1 with FreezePanes keeps the label column A in view while scrolling
                ' right.
                With ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                ThisAddIn.Application.ActiveWindow.FreezePanes = True
                ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' B46 holds This Year Begin Date, the 46th field. It is given the MMM-dd-yyyy
                    ' format and copied, so the clipboard receives its displayed text rather than
                    ' the cell's underlying date value.
                    ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    Dim data As String
                    ' StartDate1 keeps the clipboard text as copied, in the month-name format set
                    ' above. The text box gets the same text converted to dd-MM-yyyy when CDate
                    ' can parse it, and the unconverted text when it cannot.
                    data = System.Windows.Forms.Clipboard.GetText
                    StartDate1 = data
                    Try
                        data = Format(CDate(data), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    Txt_StartingPeriod.Text = data
                Catch ex As Exception
                End Try
                ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The temporary sheet is deleted only after the date has been read, with
                    ' alerts off so Excel does not ask for confirmation. A failed delete leaves
                    ' the sheet in place and is ignored.
                    ThisAddIn.Application.ActiveWorkbook.Worksheets(TmpSheetName).delete()
                Catch ex As Exception
                End Try
                ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ThisAddIn.Application.DisplayAlerts = True
            End Try
            ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            Try
                If cCn IsNot Nothing Then cCn.Close()
            Catch ex2 As Exception
            End Try
            ThisAddIn.Application.DisplayAlerts = True
            ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try
    End Sub
End Class
