' Pulls the company settings record from an ODBC data source into a scratch worksheet of the
' active workbook. It turns that record into a label/value list and reads the current
' financial-year start date from it into the form's year field, date picker and text box. The
' steps run in a fixed order: open the ADO connection and recordset, load them through an Excel
' QueryTable, close the database objects, relabel and transpose the sheet, read cell B46, then
' delete the scratch sheet. Connection or recordset failures end the progress bar and return
' early. The Finally block restores Excel's alert and screen-updating flags on every exit path.
Imports System.Data.SqlClient
Imports System.Management
Imports System.Runtime.InteropServices
Imports WINCER_GRD
Imports WINCER_PF.WINCER_PF
Imports WINCER_Tab.CustomTabControl
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The sheet is only scratch space and is deleted before returning. What callers gain is
    ''' StartDate1, Mon_Year, Ext_StrDate and Txt_StartingPeriod1, taken from the "This Year Begin
    ''' Date" cell.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' Alerts stay off so the later sheet deletions do not raise a confirmation prompt. The
        ' outer Finally switches both flags back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the outer Try so the outer Catch can still close an open connection.
        Dim dbConnection As Object = Nothing
        Try

            Dim sbField As String = Nothing
            Dim sbTable As String = Nothing

            ' There are 57 fields, and their order matters. The header labels written later go to
            ' columns 1 to 57 in this same order. After the transpose, field n lands in row n,
            ' which the fixed cell addresses such as B9, B24 and B46 depend on.
            sbField = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            sbTable = "StatCompanyOperations"

            Dim MyQueryTable As Excel.QueryTable
            Dim dbRecordSet As Object = Nothing
            Dim iCount As Integer = 1


            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name matches the bitness of the host Excel process.
                If IntPtr.Size = 4 Then
                    dbConnection = CreateObject("ADODB.Connection")
                    dbConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    dbConnection = CreateObject("ADODB.Connection")
                    dbConnection.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' A failed connection returns at once. No sheet has been created yet, so there is
                ' nothing to clean up.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try

            Try
                ' Any error here is swallowed, so the query still runs.
                HttpReplace()
            Catch ex As Exception

            End Try

            ' open recordset
            Try
                dbRecordSet = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. In the Open call, 1 is adOpenKeyset and 3 is adLockOptimistic,
                ' the standard ADO constants.
                dbRecordSet.CursorLocation = 3
                dbRecordSet.Open("Select " & sbField & " from  " & sbTable & " ", dbConnection, 1, 3)
            Catch ex As Exception

                Try
                    HttpReplace()
                Catch exs As Exception

                End Try


                ' The connection was opened successfully, so it is closed before the early return.
                ' No worksheet exists yet at this point.
                dbConnection.Close()
                EndProgressBar()
                Exit Sub


            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet active. Every later ActiveSheet reference relies on
            ' it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' Renaming fails if a "StartYear" sheet already exists, so a millisecond suffix (0
                ' to 999) is added instead.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' This reference is kept so the sheet can still be deleted even if its name or the
            ' active sheet changes later.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The ADO recordset becomes the data source of a new QueryTable anchored at A1. The
            ' query does not run until Refresh.
            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(dbRecordSet, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            End With


            cDs = New DataSet
            ' The most recently added QueryTable on the sheet is the one just created at A1.
            MyQueryTable = Globals.ThisAddIn.Application.ActiveSheet.QueryTables(Globals.ThisAddIn.Application.ActiveSheet.QueryTables.count)
            Try
                ' Refresh writes the header row and data rows onto the sheet.
                MyQueryTable.Refresh()
            Catch
                ' The half-built sheet is removed before the error is rethrown to the outer Catch,
                ' which closes the connection.
                objTempSheet.delete
                Throw
            End Try

            ' The data is already on the sheet, so the recordset and connection are released
            ' before the slow formatting work. Setting the connection to Nothing stops the outer
            ' Catch from closing it again.
            dbRecordSet.Close()
            dbConnection.Close()
            dbConnection = Nothing

            Try


                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' This selects the contiguous header cells from A1 to the right.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                End With

                With Globals.ThisAddIn.Application.Selection
                    ' This strips "$" from column names that come back with their raw field names,
                    ' such as $Name.
                    .Replace(What:="$", Replacement:="", lookat:=Excel.XlLookAt.xlPart,
                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                SearchFormat:=False, ReplaceFormat:=False)
                End With

                ' All 57 headers are overwritten with display labels in the field order of
                ' sbField. Reordering either list without the other puts labels on the wrong data.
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


                Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit


                ' The whole block is left-aligned first. Selected value rows are later set back to
                ' right alignment.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' This is the first empty row under the header plus data rows, which assumes the
                ' data starts at row 1. For example, a header and one company give 2 used rows, so
                ' aa is 3.
                Dim aa As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                ' These two steps select the whole contiguous table: first down from A1, then
                ' right.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                End With

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                End With

                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & aa & "").Select

                With Globals.ThisAddIn.Application.Selection
                    ' The table is pasted transposed below itself, so each field becomes a row,
                    ' with labels in column A and each company's values in the columns after it.
                    .PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                End With

                ' The original rows are deleted from the bottom up, so each deletion does not
                ' shift rows still to be deleted. With aa = 3, rows 2 and 1 go, and the transposed
                ' list moves up to start at A1.
                For i = aa - 1 To 1 Step -1
                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1)
                        .Entirerow.delete
                    End With

                Next


                ' Each block right-aligns value rows by field position, extending right across
                ' filled columns. The rows are 1 to 3 (dates), 9 (PIN), 24, 26 and 28 (codes), 33
                ' to 44 (numbers, due dates, ids) and 46 to 53 (year and quarter dates). Errors
                ' are ignored because this is only formatting.
                Try
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range("B1:B3").Select
                    End With

                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select

                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End With

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 and freezing keeps the label column visible while
                    ' scrolling across companies.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Failures in these helpers are swallowed, so the start date is still read.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B46 is row 46, the "This Year Begin Date" of the first company. Its format
                    ' is set to MMM-dd-yyyy before copying, so the clipboard receives the text in
                    ' that form.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    ' StartDate1 keeps the copied text as it is. The local copy is reformatted to
                    ' dd-MM-yyyy, or left unchanged if CDate cannot parse it.
                    Dim oStartDate1 As String = Clipboard.GetText()
                    StartDate1 = oStartDate1
                    Try
                        oStartDate1 = Format(CDate(oStartDate1), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' Both date formats end in the four-digit year, so the last four characters
                    ' give the year.
                    Mon_Year = oStartDate1.Substring(oStartDate1.Length - 4)
                    ' If any step in this block throws, the assignments after it are skipped and
                    ' the form fields keep their old values.
                    Ext_StrDate.Value = CDate(StartDate1)
                    Txt_StartingPeriod1.Text = oStartDate1
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try

                    ' The sheet is deleted by name first. If the name lookup fails, the held
                    ' reference is used, with alerts suppressed either way.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True



            Catch ex As Exception
                ' If a formatting step fails outside its own catches, the scratch sheet is still
                ' removed quietly.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    objTempSheet.delete
                Catch exDel As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' This runs on the normal path, and also after the inner Catch has already ended the
            ' progress bar.
            EndProgressBar()
        Catch ex As Exception
            ' State 0 is adStateClosed. After a successful refresh the connection is Nothing, so
            ' this only closes a connection left open by an earlier failure.
            If dbConnection IsNot Nothing AndAlso dbConnection.State <> 0 Then dbConnection.Close()
            EndProgressBar()
        Finally
            ' These also run after the early Exit Sub returns, because Finally runs on every way
            ' out of the Try.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
