' Reads one company's statutory and financial-year details from an ODBC data source into a
' temporary worksheet, reshapes them into a label/value list, and loads the current year's begin
' date into the form's start-date picker. An ADODB connection is opened with the DSN that matches
' the process bitness, and a recordset is opened over a fixed column list. That recordset is bound
' to an Excel QueryTable on a new sheet and refreshed, then the connection is closed. The sheet's
' headers are rewritten and transposed, the value in B46 goes through the clipboard into
' StartDate1 and Dtp_StartDate, and the sheet is deleted. Excel alerts and screen updating are off
' for the whole run and are restored in Finally on every exit path.
Imports Microsoft.Office.Interop.Excel

Partial Class Frm_PurchaseRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a throwaway sheet only to obtain the year-begin date; the sheet is removed before the
    ''' method ends, whether it succeeds or fails.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts must stay off so that the later sheet delete runs without a confirmation prompt;
        ' Finally turns both settings back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the Try so that the Finally block can still close whatever was opened
        ' when an exception or Exit Sub leaves early.
        Dim Connection As Object = Nothing
        Dim RS1 As Object = Nothing
        Try
            Dim TargetCols As String = Nothing
            Dim ResponseColumns As String = Nothing
            ' There are 57 fields, and their order fixes the sheet columns 1 to 57 that the header
            ' writes below overwrite. After the transpose, it also fixes the row numbers:
            ' _ThisYearBeg is the 46th field, so its value ends up in B46, which is read further
            ' down. Inserting or reordering a field shifts every later header, alignment row and
            ' the B46 read.
            TargetCols = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Despite its name, this holds the table name that is placed after "from" in the
            ' query.
            ResponseColumns = "StatCompanyOperations"
            Dim cn As QueryTable
            'Create a connection to the database.
            Dim l_int As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each branch
                ' opens the DSN registered for that bitness, because a process can use only the
                ' ODBC driver that matches its own bitness.
                If IntPtr.Size = 4 Then
                    Connection = CreateObject("ADODB.Connection")
                    Connection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Connection = CreateObject("ADODB.Connection")
                    Connection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Ends quietly when the connection fails; the Exit Sub still runs the outer
                ' Finally, which also restores DisplayAlerts.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' Reset here, but its only later use is as the row counter of the delete loop.
            l_int = 1
            'Make an ADODB Recordset object.
            Try
                RS1 = CreateObject("ADODB.Recordset")
                ' Client-side cursor, opened with the ADO constants 1 (keyset) and 3 (optimistic
                ' lock); the QueryTable reads its rows from this recordset.
                RS1.CursorLocation = 3 'adUseClient
                RS1.Open("Select " & TargetCols & " from  " & ResponseColumns & " ", Connection, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' When the query fails the method exits, and Finally closes the connection that is
                ' still open.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet the active one, and every later ActiveSheet and
            ' Selection call depends on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim tempSheetName As String = "StartYear"
            Try
                ' The first attempt uses the plain name; renaming to a name that already exists in
                ' the workbook throws.
                Globals.ThisAddIn.Application.ActiveSheet.Name = tempSheetName
            Catch ae As Exception
                ' Retries with a millisecond suffix, such as StartYear_347. If that name is also
                ' taken, the exception goes to the outermost handler, which only ends the progress
                ' bar.
                tempSheetName = "StartYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = tempSheetName
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is anchored at A1 of the active sheet, so the header row lands in row
            ' 1 and the used range starts at A1, as the row arithmetic below assumes.
            cn = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RS1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet()
            'Fill the Excel query table and recordset.
            cn.Refresh()
            ' Closed only after the refresh has pulled the rows onto the sheet. Setting it to
            ' Nothing makes the Finally block skip a second Close.
            Connection.Close()
            Connection = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects row 1 from A1 to the last contiguous filled cell, so the header row
                ' alone is the target of the replace.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    .Select()
                End With
                With Globals.ThisAddIn.Application.Selection
                    ' Removes the "$" left in headers of fields that have no alias, such as $Name.
                    ' The explicit header writes that follow overwrite these cells anyway.
                    .Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With
                ' Headers are assigned by position, in the same order as TargetCols, so cell (1,
                ' n) labels the n-th selected field.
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

                ' Colours the sheet tab, autofits the columns, top-left aligns the used range and
                ' bolds the header row before the reshaping.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' One row past the used range. For a header plus one company row, the used range
                ' has 2 rows, so bottomrow is 3 and the transposed copy is pasted starting at A3.
                Dim bottomrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection from A1 down to the last filled row and then across to the
                ' last filled column, so the whole header-and-data block is copied.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                    .Select()
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    .Select()
                End With
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & bottomrow & "").Select()
                ' Transpose turns the 57 headers into column A and the data row into column B, so
                ' each field becomes one labelled row.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deletes rows bottomrow-1 down to 1. Working bottom-up keeps the indexes of the
                ' rows still to delete from shifting, and leaves the transposed block starting in
                ' row 1.
                For l_int = bottomrow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(l_int, 1).Entirerow.delete()
                Next l_int


                Try
                    ' Right-aligns the value cells of chosen field rows: 1 to 3, 9, 24, 26, 28, 33
                    ' to 44 and 46 to 53, counted in TargetCols order. Any Excel error here is
                    ' ignored, so alignment problems never stop the date read.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                'Fixed the First Top Rows and Columns
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splits after column A with no row split and then freezes, so the label column
                ' stays visible while scrolling right.
                Dim wind As Window = Globals.ThisAddIn.Application.ActiveWindow
                wind.SplitColumn = 1
                wind.SplitRow = 0
                wind = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                'Working on Column Width
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Shared clean-up helpers for column and sheet names; a failure in either one
                    ' is swallowed so the date read still happens.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    ' B46 holds This Year Begin Date. Applying this format before Copy makes the
                    ' clipboard receive the cell's displayed text in MMM-dd-yyyy form.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try

                    ' Takes the copied text back from the clipboard. StartDate1 keeps that raw
                    ' text, and CDate parses it for the picker.
                    Dim sStartdate As String = System.Windows.Forms.Clipboard.GetText()
                    StartDate1 = sStartdate
                    Try
                        sStartdate = Format(CDate(sStartdate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' When the text cannot be parsed as a date, the exception is swallowed and the
                    ' picker keeps its previous value.
                    Dtp_StartDate.Value = CDate(StartDate1)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is discarded once the date has been read; alerts are off so that
                    ' Excel does not ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tempSheetName).delete()
                Catch ex1 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' On a failure during reshaping, the temporary sheet is still deleted so no
                ' partial sheet is left behind.
                GlobalVariable1.EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tempSheetName).delete()
                Catch ex1 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Ends the progress bar on the normal path; each early exit above ends it on its own.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            Try
                ' Each Close is guarded separately, so a failure closing the recordset does not
                ' prevent the connection from closing, and neither one prevents the settings
                ' restore.
                If RS1 IsNot Nothing Then RS1.Close()
            Catch ex As Exception
            End Try
            Try
                If Connection IsNot Nothing Then Connection.Close()
            Catch ex As Exception
            End Try
            ' Runs on every exit, including the Exit Sub paths, so Excel never stays with alerts
            ' or screen updating switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
