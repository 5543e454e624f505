' Reads one company's settings and period dates from Tally over ODBC and uses them to set the
' form's end-date picker. An ADO connection and recordset feed an Excel QueryTable on a new,
' temporary worksheet. The sheet is then relabelled, transposed into a two-column label/value list
' and formatted. The value in B47 is moved through the clipboard into EndDate1 and Dtp_EndDate,
' and the sheet is deleted. Excel's alert and screen-update flags are switched off for the whole
' run and restored in the outer Finally, so every path, including the early Exit Sub returns,
' leaves Excel usable.
Imports System.Threading.Thread
Imports System.Net.Http
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_GSTR1
    Inherits System.Windows.Forms.Form

#Region "Getting Active Year"
    ''' <summary>
    ''' Precondition is that Tally is running with a company open. If the connection fails, the
    ''' method returns silently. If the query fails, it shows a message and closes this form.
    ''' Otherwise it fills EndDate1 and Dtp_EndDate as a side effect and leaves no extra sheet
    ''' behind.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts stay off so that the sheet rename, delete and paste steps never stop for a
        ' confirmation prompt. Screen updating stays off so the temporary sheet work is not drawn.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' The select list holds 57 fields, and their order matters. The header labels written
            ' later overwrite row 1 by column number, and after the transpose field n sits in row
            ' n. So inserting or removing a field shifts every later label and also the B47 cell
            ' that holds _ThisYearEnd.
            Dim _Delimiters As String = Nothing
            Dim TableName As String = Nothing
            '-------------------------------------------------------------------------------
            _Delimiters = "$StartingFrom as [Starting From],$BooksFrom as [Books From]," & _
            "$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name]," & _
            "$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country]," & _
            "$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period]," & _
            "$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period]," & _
            "$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period]," & _
            "$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period]," & _
            "$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code]," & _
            "$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service]," & _
            "$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name]," & _
            "$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name]," & _
            "$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name]," & _
            "$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type]," & _
            "$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally]," & _
            "$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date]," & _
            "$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date]," & _
            "$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date]," & _
            "$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date]," & _
            "$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date]," & _
            "$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date]," & _
            "$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date]," & _
            "$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date]," & _
            "$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            '-------------------------------------------------------------------------------
            TableName = "StatCompanyOperations"
            '-------------------------------------------------------------------------------
            Dim qT As Excel.QueryTable
            ' DB and RS are late-bound ADO COM objects created by ProgID, so their members are
            ' resolved at run time.
            Dim DB As Object = Nothing
            Dim RS As Object = Nothing
            Dim i As Integer
            '-------------------------------------------------------------------------------
            Try
                ' ODBC DSNs are registered per bitness. The process pointer size picks the
                ' matching Tally DSN: 4 bytes uses the 32-bit DSN and 8 bytes uses the 64-bit one.
                If IntPtr.Size = 4 Then
                    DB = CreateObject("ADODB.Connection")
                    DB.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    DB = CreateObject("ADODB.Connection")
                    DB.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends the method without a message. The outer Finally still
                ' runs and restores DisplayAlerts and ScreenUpdating.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' HttpReplace is called several times in this method. Each call is wrapped so that
                ' its failure never stops the data load.
                HttpReplace()
            Catch ex As Exception
            End Try
            i = 1
            Try
                RS = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor. The recordset opens with cursor
                ' type 1 and lock type 3, and the QueryTable then reads from it.
                RS.CursorLocation = 3
                '-------------------------------------------------------------------------------
                RS.Open("Select " & _Delimiters & " from  " & TableName & " ", DB, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any failure here is reported as Tally not being open. The connection is closed
                ' first, then the user is told, and the form is closed.
                If DB IsNot Nothing Then DB.Close()
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            '-------------------------------------------------------------------------------
            Dim EndYearSheetName As String = "EndYear"
            ' This Try/Finally closes RS and DB once the QueryTable refresh has run, whether or
            ' not the sheet steps before it succeed.
            Try
            STartProgressBar()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            With Globals.ThisAddIn.Application
                ' Sheets.Add makes the new sheet active. Every later ActiveSheet reference depends
                ' on it staying active until it is deleted.
                .ActiveWorkbook.Sheets.Add()
            End With
            '-------------------------------------------------------------------------------
            Try
                ' The rename throws if a sheet named EndYear already exists. The fallback appends
                ' the current millisecond, for example EndYear_437. EndYearSheetName keeps the
                ' name actually used so the delete at the end finds this sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                EndYearSheetName = "EndYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            End Try
            '-------------------------------------------------------------------------------
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable is bound to the still-open recordset with its destination at A1. No
            ' data lands until Refresh, which must therefore run before the Finally closes RS.
            qT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New System.Data.DataSet
            qT.Refresh()
            Finally
                RS.Close()
                DB.Close()
                DB = Nothing
            End Try
            '-------------------------------------------------------------------------------
            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                    ' The selection runs from A1 rightward across the header row returned by the
                    ' query, and "$" is stripped from those headers. The fixed labels below then
                    ' overwrite columns 1 to 57 by position.
                    .Cells(1, 1).select
                    With .ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    End With
                    .Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    .Cells(1, 1).value = "Starting From"
                    .Cells(1, 2).value = "Books From"
                    .Cells(1, 3).value = "VAT Applicable Date"
                    .Cells(1, 4).value = "Name"
                    .Cells(1, 5).value = "Company Name"
                    .Cells(1, 6).value = "Address"
                    .Cells(1, 7).value = "EMail"
                    .Cells(1, 8).value = "State Name"
                    .Cells(1, 9).value = "PIN"
                    .Cells(1, 10).value = "Phone No"
                    .Cells(1, 11).value = "Country"
                    .Cells(1, 12).value = "VAT Paymentt Period"
                    .Cells(1, 13).value = "CST Paymentt Period"
                    .Cells(1, 14).value = "Service Tax Payment Period"
                    .Cells(1, 15).value = "TDS Payment Period"
                    .Cells(1, 16).value = "TCS Payment Period"
                    .Cells(1, 17).value = "Provident Fund  Payment Period"
                    .Cells(1, 18).value = "Prof. Tax Payment Period"
                    .Cells(1, 19).value = "ESI Payment Period"
                    .Cells(1, 20).value = "Service Tax Reg. No."
                    .Cells(1, 21).value = "Service Tax Assessee Code"
                    .Cells(1, 22).value = "Service Tax Entity Type"
                    .Cells(1, 23).value = "Service Tax Major Service"
                    .Cells(1, 24).value = "Service Tax Division Code"
                    .Cells(1, 25).value = "Service Tax Division Name"
                    .Cells(1, 26).value = "Service Tax Range Code"
                    .Cells(1, 27).value = "Service Tax Range Name"
                    .Cells(1, 28).value = "Service Tax Commrt. Code"
                    .Cells(1, 29).value = "Service Tax Commrt. Name"
                    .Cells(1, 30).value = "Service Tax Premises Code No."
                    .Cells(1, 31).value = "VAT Dealer Type"
                    .Cells(1, 32).value = "Connect Name"
                    .Cells(1, 33).value = "Mobile Numbers"
                    .Cells(1, 34).value = "Company Number in Tally"
                    .Cells(1, 35).value = "Statutory Version of Tally"
                    .Cells(1, 36).value = "VAT Payment Due Date"
                    .Cells(1, 37).value = "CST Paymentt Due Date"
                    .Cells(1, 38).value = "ST Payment Due Date"
                    .Cells(1, 39).value = "TDS Payment Due Date"
                    .Cells(1, 40).value = "TCS Payment Due Date"
                    .Cells(1, 41).value = "PF Payment Due Date"
                    .Cells(1, 42).value = "Prof. Tax Payment Due Date"
                    .Cells(1, 43).value = "ESI Payment Due Date"
                    .Cells(1, 44).value = "User Account Ids"
                    .Cells(1, 45).value = "DataBase Name in Tally"
                    .Cells(1, 46).value = "This Year Begin Date"
                    .Cells(1, 47).value = "This Year End Date"
                    .Cells(1, 48).value = "Previous Year Begin Date"
                    .Cells(1, 49).value = "Previous Year End Date"
                    .Cells(1, 50).value = "This Quarter Begin Date"
                    .Cells(1, 51).value = "This Quarter End Date"
                    .Cells(1, 52).value = "Previous Quarter Begin Date"
                    .Cells(1, 53).value = "Previous Quarter End Date"
                    .Cells(1, 54).value = "Name"
                    .Cells(1, 55).value = "Address1"
                    .Cells(1, 56).value = "Address2"
                    .Cells(1, 57).value = "Address3"
                    '----------------------------------------------------
                    .ActiveSheet.Tab.ColorIndex = 33
                    .ActiveSheet.columns.autofit()
                    '----------------------------------------------------
                    .ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    '----------------------------------------------------
                    .ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    .ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    .ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' With the one company row the query returns, the used range has 2 rows
                    ' (header plus data), so this value is 3.
                    Dim RowNumberForLastRow As Integer = .ActiveSheet.usedrange.rows.count + 1
                    ''-----------------------------------------------------------------------------------
                    .ActiveSheet.Range("A1").Select()
                    With .ActiveSheet
                        ' The selection grows from A1 down to the last filled row and then right
                        ' to the last filled column. That covers the header and data block.
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    End With
                    With .ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    End With
                    .Selection.Copy()
                    .ActiveSheet.Range("A" & RowNumberForLastRow & "").Select()
                    ' Transpose pastes the 2×57 block as a 57×2 block at A3, so labels go to
                    ' column A and values to column B.
                    .Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                    ' The loop deletes rows 2 and then 1 so the transposed block moves up to
                    ' A1:B57. Field n now sits in row n with its value in B. Deleting bottom-up
                    ' keeps the lower row index valid while the loop runs.
                    For i = RowNumberForLastRow - 1 To 1 Step -1
                        .ActiveSheet.Cells(i, 1).Entirerow.delete()
                    Next
                End With
                Try
                    ' These rows follow the select-list positions. Rows 1 to 3 are the Starting
                    ' From, Books From and VAT Applicable dates, row 9 is PIN, and rows 46 to 53
                    ' are the year and quarter dates. Their values are right-aligned. Errors are
                    ' swallowed so that a formatting failure cannot block the date extraction.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    '--------------------------------------
                Catch ex1 As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 with no row split, then freezing, keeps the label
                    ' column visible while the values scroll.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                '------------------------------------------
                Try
                    ' A failure in either call is ignored, so the end-date extraction below still
                    ' runs.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex1 As Exception
                End Try

                Try
                    ' B47 holds This Year End Date because _ThisYearEnd is the 47th field in the
                    ' select list. Setting a month-name format before Copy fixes the text form
                    ' that goes onto the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex1 As Exception
                End Try
                'Convert Excel Date to String Date.
                Try
                    ' EndDate1 keeps the raw clipboard text, and CDate parses it for the date
                    ' picker. If the text cannot be parsed, the picker keeps its previous value
                    ' and no error is shown.
                    Dim v As String = System.Windows.Forms.Clipboard.GetText()
                    EndDate1 = v
                    Try
                        v = Format(CDate(v), "dd-MM-yyyy")
                    Catch ex2 As Exception
                    End Try
                    Dtp_EndDate.Value = CDate(EndDate1)
                Catch ex2 As Exception
                End Try
                '----------------------------------------------------------------------
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The temporary sheet is removed by the name stored earlier. Alerts are off at
                    ' this point so Excel does not ask to confirm the delete.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(EndYearSheetName).delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' On any failure in the sheet processing, the progress bar is ended and alerts are
                ' restored. The temporary sheet is not deleted on this path.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This runs after both the success path and the inner catch, so the progress bar is
            ' ended whichever way the processing finished.
            EndProgressBar()
            '---------------------------------------------------------------------
        Catch ex As Exception
            ' This catches failures not handled above. The Finally below then resets DisplayAlerts
            ' and ScreenUpdating in every case.
            EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
#End Region
End Class
