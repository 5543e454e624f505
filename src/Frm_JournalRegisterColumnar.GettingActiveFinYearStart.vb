' Reads the company's current financial-year start date from an ODBC data source and loads it into
' the form's start-date picker, using a throwaway Excel worksheet as the staging area.
' GettingActiveFinYearStart opens an ADO connection and recordset over a 57-field company query
' and drops the result onto a new sheet through a QueryTable. It then relabels and transposes that
' sheet so each field becomes a labelled row, copies the "This Year Begin Date" value cell to the
' clipboard and parses it. The staging sheet is deleted at the end, and Excel's alert and
' screen-updating flags, switched off at entry, are restored in a Finally block on every exit
' path. Several GlobalVariable1 helpers are called along the way, and their failures are
' swallowed.
#Region "Imports"

Imports Microsoft.Office.Interop.Excel
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.Cryptography

#End Region

Partial Public Class Frm_JournalRegisterColumnar
    Inherits System.Windows.Forms.Form

#Region " Getting Active Fin Year Start and End Date "
    ''' <summary>
    ''' Results reach the rest of the form only through the StartDate1 field and the Dtp_StartDate
    ''' picker; most failures are caught and end the progress bar rather than propagate.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts are silenced so the later sheet deletions don't prompt, and screen updating is
        ' paused while the staging sheet is built; the Finally block turns both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim strCompanyInfo As String = Nothing
            Dim stTableName As String = Nothing
            Dim objAdoConnection As Object = Nothing
            Dim objAdorset As Object = Nothing
            Dim IntRr As Integer = Nothing
            Dim qt6 As QueryTable
            ' The select list fixes the column order that later code depends on. The 57 captions
            ' written to row 1 and the hard-coded B-column rows used after transposing all assume
            ' this exact order; for example, field 46, the this-year begin date, becomes row 46.
            ' Adding, removing or moving a field means updating both places.
            strCompanyInfo =
                "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN]," &
                "$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period]," &
                "$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code]," &
                "$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name]," &
                "$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers]," &
                "$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," &
                "$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date]," &
                "$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name]," &
                "$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date]," &
                "$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date]," &
                "$_Name,$_Address1,$_Address2,$_Address3"

            stTableName = "StatCompanyOperations"

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is picked
                ' to match the bitness of the host process, since ODBC data sources are registered
                ' separately for each.
                If IntPtr.Size = 4 Then
                    objAdoConnection = CreateObject("ADODB.Connection")
                    objAdoConnection.Open(
                        "DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objAdoConnection = CreateObject("ADODB.Connection")
                    objAdoConnection.Open(
                        "DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the data source can't be opened, the routine gives up quietly; the Finally
                ' block still restores alerts and screen updating.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            IntRr = 1
            Try
                objAdorset = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                objAdorset.CursorLocation = 3
                objAdorset.Open("Select " & strCompanyInfo & " from  " & stTableName & " ", objAdoConnection, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try


            Catch ex As Exception
                ' On a failed query, the connection opened above is closed before leaving, so it
                ' isn't held open after the routine exits.
                GlobalVariable1.HttpReplace()
                If objAdoConnection IsNot Nothing Then objAdoConnection.Close()
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' The added sheet becomes the active sheet, and every later ActiveSheet reference
            ' relies on that until the sheet is deleted at the end.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming throws if a sheet called StartYear already exists; the current
                ' millisecond (0 to 999) is then appended to get a different name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' Keeps a reference to the staging sheet, so it can still be deleted when the rename
            ' fell back to a suffixed name.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            'Populating the Excel Sheet with a query from Tally
            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables
                ' The QueryTable writes the field names in row 1 and one row per record below it,
                ' starting at A1 of the staging sheet.
                qt6 = .Add(Connection:=objAdorset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New DataSet()
                Try
                    ' If the refresh fails, the ADO objects are closed and the staging sheet is
                    ' removed before the exception is rethrown to the outer handler, which ends
                    ' the progress bar.
                    qt6.Refresh()
                Catch ex As Exception
                    objAdorset.Close()
                    objAdoConnection.Close()
                    objTempSheet.delete
                    Throw
                End Try
            End With
            ' The data now lives in cells, so the recordset and connection are no longer needed.
            objAdorset.Close()
            objAdoConnection.Close()
            objAdoConnection = Nothing

            'Replacing Field Names

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects the header row from A1 to its last contiguous filled cell and strips any
                ' $ characters from the returned field names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                ' Every caption is then overwritten by position, so caption n must describe the
                ' nth field of the select list; nothing here matches by name.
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

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33 ' Colouring the Tab

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit() ' Fit the Table header Width to suit the Column Width
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop ' Align the Table Body to Top
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft 'Align the Table Body to Left
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft ' Align the First column to Left
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True ' Bolding the Table Header Font
                ' IntRr points at the first empty row under the data. With a single company
                ' record, the used range is two rows, so IntRr is 3.
                IntRr = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() ' Copy the table and paste it transposed below
                ' The selection runs from A1 down column A and then right along the header,
                ' covering the header row plus the data rows.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & IntRr & "").Select()
                ' Pasting with Transpose turns each column into a row. In the single-record
                ' example, the 57 captions land in A3:A59 and the values in B3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deleting rows IntRr-1 down to 1 removes the original horizontal block. Going
                ' bottom-up keeps each remaining row number valid, and afterwards the transposed
                ' block starts at row 1, so field n sits in row n.
                For IntSub = IntRr - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(IntSub, 1).Entirerow.delete
                Next
                Try
                    ' These ranges pick rows by field position: the three opening dates, the PIN,
                    ' the division, range and Commrt codes, fields 33 to 44, and the eight year
                    ' and quarter dates in rows 46 to 53. Each range is extended right across any
                    ' further record columns and right-aligned.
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

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Freeze the Table Headings and Language Names(Static Labels for Values)
                ' A split at column 1 with no split row, then frozen, keeps column A visible while
                ' scrolling across values, because column A now holds the field captions.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit() ' Autofiting the Table

                Try
                    ' Failures in these helpers are ignored, so the date extraction below still
                    ' runs.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' After the transpose, B46 holds the first record's This Year Begin Date.
                    ' Giving it the fixed MMM-dd-yyyy format makes the text that Copy puts on the
                    ' clipboard follow one known pattern rather than the workbook's default date
                    ' display.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try

                Try
                    ' Clipboard.GetText returns the copied cell as text, which CDate then parses.
                    ' If the clipboard holds no text or CDate can't read it, the exception is
                    ' swallowed, Dtp_StartDate keeps its previous value, and StartDate1 is left
                    ' holding whatever text was read.
                    StartDate1 = Clipboard.GetText
                    Dim dtStartDate As Date = CDate(StartDate1)
                    Try
                        ' If reformatting fails, StartDate1 keeps the raw clipboard text.
                        StartDate1 = Format(dtStartDate, "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    Dtp_StartDate.Value = dtStartDate
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                ' Alerts are switched off again so Excel doesn't ask for confirmation when the
                ' sheet is deleted.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletes the staging sheet by the name it actually received, or through the
                    ' saved object if that lookup fails. The date has already been read, so
                    ' nothing on the sheet is needed afterwards.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception

                    objTempSheet.delete

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the relabelling, transposing or date extraction lands
                ' here. The staging sheet then stays in the workbook, because its deletion sits
                ' inside the same Try.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' Reached both after a normal run and after a caught formatting failure, so the
            ' progress bar is ended in either case.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Catches the rethrown refresh failure and any other error raised above, so those
            ' errors don't propagate to the caller.
            GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
#End Region

End Class
