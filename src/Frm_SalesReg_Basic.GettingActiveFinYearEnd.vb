' Reads the company record from an ODBC data source into a temporary Excel sheet and uses its This
' Year End Date to set the form's end-date picker. The single method opens an ADO connection and
' recordset, and loads them into a new sheet through a QueryTable. It then renames the headers and
' turns the result so that each field sits on its own row. It reads the date back through the
' clipboard and deletes the sheet again. Screen updating and alerts are switched off at the start
' and restored in the Finally block on every exit path.
Imports System.Data
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.Convert
Imports Mixpanel
Imports WINCER_GRD
Imports Newtonsoft.Json
Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must run on the UI thread, because it touches the form's controls and reads the Windows
    ''' clipboard. It overwrites the clipboard contents and briefly adds a worksheet to the active
    ''' workbook.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Both flags stay off for the whole import, so the sheet building and deletion below run
        ' without prompts or redraws; the Finally block turns them back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the Try so the outer Catch can still close a connection that was opened
        ' before a later step failed.
        Dim cnADO As Object = Nothing

        Try

            Dim selString As String = Nothing
            Dim FromTbl As String = Nothing
            ' The column order here fixes the layout used further down: header k in row 1 is
            ' overwritten by name, and after the transpose field k lands on row k. Adding,
            ' removing or reordering a field therefore shifts every hard-coded cell such as B9,
            ' B33:B44 and B47.
            selString = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName" & _
                        " as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period]" & _
                        ",$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period]," & _
                        "$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type]," & _
                        "$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code]" & _
                        ",$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No]," & _
                        "$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," & _
                        "$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date]" & _
                        ",$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date]," & _
                        "$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd" & _
                        " as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date]," & _
                        "$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            FromTbl = "StatCompanyOperations"
            Dim QTable As Excel.QueryTable
            Dim rsADO As Object = Nothing
            Dim j As Integer


            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit process
                ' and the 32-bit data source, an 8-byte pointer the 64-bit one.
                If IntPtr.Size = 4 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try

                ' Failures of HttpReplace are ignored here and at each later call, so they never
                ' stop the import.
                HttpReplace()
            Catch ex As Exception

            End Try
            j = 1


            Try
                rsADO = CreateObject("ADODB.Recordset")
                ' 3 selects the ADO client-side cursor, so the whole result is fetched before
                ' Excel reads it. Open's arguments 1 and 3 request a keyset cursor with optimistic
                ' locking.
                rsADO.CursorLocation = 3
                rsADO.Open("Select " & selString & " from  " & FromTbl & " ", cnADO, 1, 3)


                Try

                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                HttpReplace()
                EndProgressBar()
                System.Windows.Forms.MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                cnADO.Close()
                cnADO = Nothing
                Me.Close()

                Exit Sub
            End Try

            STartProgressBar()
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later step works on ActiveSheet, so
            ' nothing may activate another sheet before the cleanup.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Renaming fails if a sheet called EndYear already exists; the fallback appends the
            ' current millisecond, giving for example EndYear_437.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' Kept so the temporary sheet can be deleted by reference once the date has been read,
            ' or when formatting fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTables collection of the active sheet is reached through its index, and the
            ' query output starts at A1, with the field names in row 1 and one row per record
            ' below.
            Dim ba As Object = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables
            QTable = ba.Add(Connection:=rsADO, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Resets the form-level cDs to an empty DataSet; nothing in this method fills it.
            cDs = New DataSet
            ' Refresh copies the rows into the sheet, so it must run before the recordset and the
            ' connection are closed.
            QTable.Refresh()
            ' Both ADO objects are released straight after the refresh; everything below works
            ' only on the sheet.
            rsADO.Close()
            cnADO.Close()
            cnADO = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects row 1 from A1 to the last contiguous header and strips every "$", which
                ' the query leaves on unaliased field names such as $Name.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Header names are set by position, so the 57 assignments must follow the field
                ' order of the select list.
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
                ' One past the used rows, i.e. the first empty row below the data when it starts
                ' at row 1. With a header and one company row, rcount is 3.
                Dim rcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The block from A1 down and right is copied and pasted transposed at column A of
                ' row rcount. The 57 columns become 57 rows, with names in column A and each
                ' record's values in B onward.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rcount & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deletes the original rows from rcount-1 up to 1, so the transposed block moves
                ' up to row 1. With rcount 3, row 2 and then row 1 are removed, leaving field k on
                ' row k.
                For j = rcount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(j, 1).Entirerow.delete()
                Next

                ' Right-aligns the date, code and number rows by position: rows 1-3 are the
                ' opening dates, 9 is PIN, 24, 26 and 28 are the division, range and
                ' commissionerate codes, 33-44 run from Mobile Numbers to User Account Ids, and
                ' 46-53 are the year and quarter dates. Extending each selection to the right also
                ' covers any extra record columns. Failures here only skip the alignment.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Split after column A and freeze it, so the field names stay visible while
                ' scrolling across record columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Errors from these two helpers are ignored, so the end date is still read
                    ' even if they fail.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B47 holds This Year End Date after the transpose. Applying a fixed format
                    ' before copying makes the clipboard text come out in that format rather than
                    ' the user's regional display format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try

                    ' The clipboard now holds the displayed text of B47, which becomes the source
                    ' for EndDate1 and the end-date picker.
                    Dim datavalue As String = System.Windows.Forms.Clipboard.GetText()
                    EndDate1 = datavalue
                    Try
                        datavalue = Format(CDate(datavalue), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' If the text cannot be turned into a date, the Catch leaves the picker at its
                    ' previous value, but EndDate1 keeps the raw clipboard text.
                    Dtp_EndDate_Vch.Value = EndDate1
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet was only needed to read the date, so it is removed with alerts off
                    ' to avoid the delete prompt. Deleting by its stored name is tried first, with
                    ' the kept object as fallback.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    objTempSheet.delete()
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
            EndProgressBar()
        Catch ex As Exception
            ' Reached by failures outside the inner handlers. A connection still open at that
            ' point is closed, ignoring errors from Close itself.
            EndProgressBar()
            If cnADO IsNot Nothing Then
                Try
                    cnADO.Close()
                Catch
                End Try
                cnADO = Nothing
            End If
        Finally
            ' Runs after every path, including each Exit Sub above, so Excel is never left with
            ' screen updating or alerts off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
