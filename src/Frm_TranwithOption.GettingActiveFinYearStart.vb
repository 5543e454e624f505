' Pulls the company record from an ODBC data source into a temporary Excel worksheet and reads the
' current financial-year start date from it into the form's date controls. The method opens an ADO
' connection, runs a SELECT over a fixed list of company fields, and loads the recordset into a
' QueryTable on a newly added sheet. It then relabels the header row and transposes the block so
' each field becomes a row. It aligns and freezes the layout, copies the "This Year Begin Date"
' cell through the clipboard into the form, and deletes the sheet. Excel alerts and screen
' updating are switched off for the whole run and restored in the Finally block.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel


Imports System.Windows.Forms.DataVisualization.Charting

Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports System.Reflection.Emit
Imports System.ServiceProcess
Imports Microsoft.Office.Core
Imports System.Threading.Thread


Partial Public Class Frm_TranwithOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works entirely through the active workbook, sheet, selection and clipboard, so anything the
    ''' user has on the clipboard is replaced by the end of the run. Every failure path ends by
    ''' calling EndProgressBar, so callers are expected to have a progress bar running.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        'This sub Procedure is used to get the Starting active financial year 
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both are declared outside the Try and late-bound as Object, so the Finally block can
        ' still see and close whatever was opened before an error.
        Dim CdbCon = Nothing
        Dim rs = Nothing
        Try
            Dim FieldNames As String = Nothing
            Dim TDLNames As String = Nothing

            ' The order of these 57 fields fixes the column order of the query result, and the
            ' header labels written later are assigned purely by position. Reordering, adding or
            ' removing a field here means updating those labels, and also the row numbers used
            ' after the transpose, such as B46.
            FieldNames = "$StartingFrom as [Starting From]," & _
              "$BooksFrom as [Books From]," & _
             "$VatApplDate as [Vat Applicable Date]," & _
            "$Name," & _
            "$BasicCompanyFormalName as [Company Name]," & _
             "$Address," & _
             "$EMail," & _
             "$StateName," & _
             "$PINCode as [PIN]," & _
            "$PhoneNumber as [Phone Number]," & _
            "$CountryName as [Country]," & _
             "$VATPymtPeriod as [Vat Payment Period]," & _
             "$CSTPymtPeriod as [CST Payment Period]," & _
             "$STPymtPeriod as [ST Payment Period]," & _
             "$TDSPymtPeriod as [TDS Payment Period]," & _
             "$TCSPymtPeriod as [TCS Payment Period]," & _
             "$PFPymtPeriod as [PF Payment Period]," & _
             "$PTPymtPeriod as [PT Payment Period]," & _
             "$ESIPymtPeriod as [ESI Payment Period]," & _
             "$STRegNumber as [Service Tax Reg No]," & _
             "$STAssesseeCode as [Service Tax Assessee Code]," & _
             "$STOrgType as [Service Tax Entity Type]," & _
             "$STMajorService as [Service Tax Major Service]," & _
             "$STDivisionCode as [Service Tax Division Code]," & _
            "$STDivisionName as [Service Tax Division Name]," & _
            "$STRangeCode as [Service Tax Range Code]," & _
            "$STRangeName as [Service Tax Range Name]," & _
             "$STCommrtCode as [Service Tax Commrt Code]," & _
             "$STCommrtName as [Service Tax Commrt Name]," & _
             "$STPremisesCodeNo as [Service Tax Premises Code No]," & _
             "$VATDealerType as [VAT Dealer Type]," & _
             "$ConnectName as [Connect Name]," & _
            "$MobileNumbers as [Mobile Numbers]," & _
            "$CompanyNumber as [Company Number in Tally]," & _
             "$StatutoryVersion as [Statutory Version of Tally]," & _
             "$VATPymtDueDate as [VAT Payment Due Date]," & _
             "$CSTPymtDueDate as [CST Payment Due Date]," & _
             "$STPymtDueDate as [ST Payment Due Date]," & _
             "$TDSPymtDueDate as [TDS Payment Due Date]," & _
             "$TCSPymtDueDate as [TCS Payment Due Date]," & _
             "$PFPymtDueDate as [PF Payment Due Date]," & _
             "$PTPymtDueDate as [PT Payment Due Date]," & _
             "$ESIPymtDueDate as [ESI Payment Due Date]," & _
             "$UserAccountIds as [User Account Ids]," & _
            "$_DBName as [Database Name]," & _
            "$_ThisYearBeg as [This Year Begin Date]," & _
            "$_ThisYearEnd as [This Year End Date]," & _
             "$_PrevYearBeg as [Previous Year Begin Date]," & _
             "$_PrevYearEnd as [Previous Year End Date]," & _
             "$_ThisQuarterBeg as [This Quarter Begin Date]," & _
             "$_ThisQuarterEnd as [This Quarter End Date]," & _
             "$_PrevQuarterBeg as [Previous Quarter Begin Date]," & _
             "$_PrevQuarterEnd as [Previous Quarter End Date]," & _
            "$_Name," & _
            "$_Address1," & _
            "$_Address2," & _
            "$_Address3"

            ' The table or collection named in the FROM clause of the query built from FieldNames.
            TDLNames = "StatCompanyOperations"

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name is picked to match the process bitness. If the size is neither, CdbCon
                ' stays Nothing and the later Open call fails into the error handler.
                If IntPtr.Size = 4 Then
                    CdbCon = CreateObject("ADODB.Connection")
                    CdbCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    CdbCon = CreateObject("ADODB.Connection")
                    CdbCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, nothing has been added to the workbook yet.
                ' Exit Sub still runs the outer Finally, which restores both Excel flags.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try
                ' Errors from HttpReplace are swallowed here and after the recordset opens, so a
                ' failure there never stops the import.
                HttpReplace()
            Catch ex As Exception
            End Try


            Dim m_intCol As Integer = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                ' The SQL text is plain concatenation of the field list and the table name. The
                ' recordset stays open after this point, because the QueryTable below reads from
                ' it.
                rs.Open("Select " & FieldNames & " from  " & TDLNames & " ", CdbCon, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try


            Catch ex As Exception
                ' HttpReplace is not guarded here, so an exception it raises inside this handler
                ' escapes to the outer Catch, which also calls EndProgressBar.
                HttpReplace()

                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet the active one. Every later ActiveSheet, Cells and
            ' Selection reference depends on it staying active until the end.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Setting the name fails if a "StartYear" sheet already exists. In that case a
                ' millisecond suffix is added.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' Now.Millisecond gives 0 to 999, for example "StartYear_417". If that name is
                ' also taken, the exception leaves this handler for the outer Catch, and the added
                ' sheet is left behind.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' Keeps a reference to the added sheet so it can be deleted at the end, whatever name
            ' it ended up with.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Call Delimiters()
            Catch ex As Exception
            End Try
            ' Worksheets(ActiveSheet.Index) resolves to the sheet just added, so the QueryTable
            ' writes the recordset there with its top-left corner at A1.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New System.Data.DataSet
            ' Refresh pulls the rows into the sheet. Row 1 holds the field headers and each record
            ' follows in its own row, so a single company gives rows 1 and 2.
            qt.Refresh()

            ' After the refresh the sheet holds the data, so the connection is closed and cleared.
            ' The Finally check then skips it because it is Nothing.
            CdbCon.Close()
            CdbCon = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects from A1 rightward to the last contiguous filled header cell, and the
                ' Replace below removes any "$" from those header cells only.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Fixed labels overwrite the headers by column number, 1 to 57, in the same order
                ' as FieldNames. Column 46, for example, is "This Year Begin Date".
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

                ' Autofit and alignment run on the untransposed data. Autofit is repeated after
                ' the transpose because the column widths change.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                ' test is the first empty row below the data. With one record, UsedRange covers
                ' rows 1 to 2, so test = 3.
                Dim test As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown))).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))).Select()
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & test & "").Select
                ' The block from A1 down and right is pasted transposed at A{test}. With test = 3,
                ' the 57 labels land in A3:A59 and the values in B3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Rows are deleted bottom-up, from test - 1 down to 1, so the row indexes still to
                ' be deleted do not shift. In the example, rows 2 and 1 go, and the transposed
                ' block moves up so that row k holds field k.
                For i = test - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow().delete()
                Next
                Try
                    ' Because row k now holds field k, these rows are: 1 to 3 the first three date
                    ' fields, 9 PIN, 24, 26 and 28 the service tax division, range and
                    ' commissionerate codes, 33 to 44 mobile numbers through user account ids, and
                    ' 46 to 53 the year and quarter dates. Each selection extends rightward across
                    ' all filled value columns before being right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight


                    ' Any failure in this block only skips the remaining right-alignment steps.
                    ' The form update further down still runs.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, (Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select

                Dim window As Microsoft.Office.Interop.Excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                ' SplitColumn = 1 with SplitRow = 0 puts the freeze line after column A. The field
                ' labels stay visible while scrolling right across the value columns.
                window.SplitColumn = 1
                window.SplitRow = 0
                window = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Both calls share one empty handler, so if the first throws, the second is
                    ' skipped and the run continues.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' After the transpose, B46 holds the "This Year Begin Date" value. Giving it a
                    ' MMM-dd-yyyy number format before copying fixes the text form that reaches
                    ' the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    ' The date travels to the form as clipboard text, so it depends on the Copy
                    ' above succeeding. If the copy failed, whatever text the clipboard already
                    ' held is read instead.
                    Dim MyData As String = System.Windows.Forms.Clipboard.GetText()
                    StartDate1 = MyData
                    Try
                        MyData = Format(CDate(MyData), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' StartDate1 is a String, so assigning it to the date picker relies on an
                    ' implicit String-to-Date conversion. If the text does not parse, the
                    ' exception is swallowed and both controls keep their earlier values.
                    Me.Dtp_StartDate.Value = StartDate1
                    Me.Input_StrDate_XML.Value = StartDate1
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is looked up by its name in the active workbook and deleted. If
                    ' that fails, the held reference is deleted directly. Alerts were set off just
                    ' above so the deletion raises no prompt.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' On any formatting or form-update error, the temporary sheet is still removed and
                ' alerts are turned back on. A failed delete is ignored.
                EndProgressBar()
                Try
                    objTempSheet.delete()
                Catch ex1 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
            ' Reached after both the success path and the inner error path, so EndProgressBar can
            ' run twice when the inner Catch has already called it.
            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
        Finally
            Try
                ' A State of 0 means closed in ADO, so only objects still open are closed here.
                ' Errors while closing are ignored, so the two Excel flags below are always
                ' restored.
                If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
                If CdbCon IsNot Nothing AndAlso CdbCon.State <> 0 Then CdbCon.Close()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub
End Class
