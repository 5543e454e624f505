' Pulls one row of company and statutory details from Tally through ODBC into a new Excel sheet,
' then turns it into a two-column list of labels and values. GeneralInfo_StatutoryInfo opens an
' ADODB connection whose DSN depends on process bitness and runs one select over
' StatCompanyOperations. It then fills the activity-log globals, adds a sheet, and loads the
' recordset through a QueryTable. It rewrites the header row, transposes the block, formats it and
' freezes column A. Finally it calls Regn_Config_Info_Gen and moves a block from the sheet named
' by Act_SheetName_Dup under the list. Connection or query failures show a message and exit; later
' failures are swallowed after EndProgressBar.
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF.processThread
Imports WINCER_GRD
Imports Microsoft.Office.Tools
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32.TaskScheduler
Imports System.Management
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

#Region "Statutory"

    ''' <summary>
    ''' Runs the whole import on the UI thread, in a fixed order: connect, query, log, add sheet,
    ''' load, reshape, then merge the extra block. Each stage after the query depends on the new
    ''' sheet being the active sheet.
    ''' </summary>
    Public Sub GeneralInfo_StatutoryInfo()
        Try
            ' The progress window opened here is closed by EndProgressBar on every failure path
            ' shown below.
            WINCER_PF.processThread.Show("Loading Statutory Info Results...Please Wait")
            Try
                Dim pComandText As String = Nothing
                Dim pComandText1 As String = Nothing
                pComandText = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
                pComandText1 = "StatCompanyOperations"

                Dim conn As Object = Nothing
                Dim rs As Object = Nothing
                Dim i As Integer
                Dim qt As Microsoft.Office.Interop.Excel.QueryTable
                Try
                    ' A pointer size of 4 means a 32-bit process and 8 means a 64-bit one, and
                    ' each uses its own DSN. The ODBC driver must match the process bitness, so
                    ' one DSN cannot serve both.
                    If (IntPtr.Size = 4) Then
                        conn = CreateObject("ADODB.Connection")
                        conn.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then
                        conn = CreateObject("ADODB.Connection")
                        conn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' A failed connection is treated as Tally not running. The method leaves
                    ' before any sheet is created and restores ScreenUpdating on the way out.
                    HttpReplace()
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch
                End Try
                i = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is the ADO client-side cursor. The Open arguments 1 and 3
                    ' request a keyset cursor with optimistic locking.
                    rs.CursorLocation = 3
                    ' Opening the recordset runs the query. An error here, such as no company
                    ' being selected in Tally, lands in the Catch below.
                    rs.Open("Select " & pComandText & " from  " & pComandText1 & " ", conn, 1, 3)
                    Try
                        HttpReplace()
                    Catch
                    End Try
                Catch ex As Exception
                    ' Close may itself fail on a half-open connection; that error is ignored so
                    ' the user still gets the message.
                    Try
                        conn.Close()
                    Catch
                    End Try
                    conn = Nothing
                    HttpReplace()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch
                End Try
                ' These globals are set before TCAAT_AddTo_Table(1) is called. Each workbook or
                ' sheet lookup is wrapped on its own, so when none is active the global keeps
                ' whatever value it held before.
                GFName = "StatutoryInformation"
                Try
                    GetCompanyName()
                Catch
                End Try
                ALgReActualFuncName = "StatutoryInformation"
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                Try
                    ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                Catch
                End Try
                Try
                    ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch
                End Try
                Try
                    ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Catch
                End Try
                TCAAT_AddTo_Table(1)

                ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference in
                ' this method means this sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "StatutoryInfo"

                    Act_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "StatutoryInfo" & "_" & Now.Millisecond
                    Act_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try
                Try
                    Delimiters()
                Catch
                End Try

                Try
                    ' The QueryTable uses the open recordset as its connection and writes from A1
                    ' of the active sheet. Row 1 gets the field names, row 2 the values.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index). _
                        QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New System.Data.DataSet
                    qt.Refresh(BackgroundQuery:=System.Reflection.Missing.Value)
                Finally
                    conn.Close()
                    conn = Nothing
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selects the header cells from A1 across to the last filled column and
                    ' removes any "$" left in the names.
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' Headers are set by column position, so column n must be field n of
                    ' pComandText. These cells replace the aliases coming from the query.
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
                    Globals.ThisAddIn.Application.Cells(1, 44).value = "DataBase Name in Tally"
                    Globals.ThisAddIn.Application.Cells(1, 45).value = "This Year Begin Date"
                    Globals.ThisAddIn.Application.Cells(1, 46).value = "This Year End Date"
                    Globals.ThisAddIn.Application.Cells(1, 47).value = "Previous Year Begin Date"
                    Globals.ThisAddIn.Application.Cells(1, 48).value = "Previous Year End Date"
                    Globals.ThisAddIn.Application.Cells(1, 49).value = "This Quarter Begin Date"
                    Globals.ThisAddIn.Application.Cells(1, 50).value = "This Quarter End Date"
                    Globals.ThisAddIn.Application.Cells(1, 51).value = "Previous Quarter Begin Date"
                    Globals.ThisAddIn.Application.Cells(1, 52).value = "Previous Quarter End Date"
                    Globals.ThisAddIn.Application.Cells(1, 53).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 54).value = "Address1"
                    Globals.ThisAddIn.Application.Cells(1, 55).value = "Address2"
                    Globals.ThisAddIn.Application.Cells(1, 56).value = "Address3"

                    ' Colour index 33 refers to the workbook's colour palette.
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' statcnts is the first row below the data. A header row plus one value row
                    ' gives 2 used rows, so statcnts is 3.
                    Dim statcnts As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Extends the selection from A1 down and then right, so the copy covers the
                    ' whole header-and-value block.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & statcnts & "").Select()
                    ' Transpose turns the 56 columns into 56 rows, with labels in column A and
                    ' values in column B, pasted below the original block.
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                    ' Rows are deleted from the bottom up, so each delete does not shift the rows
                    ' still to be removed. With statcnts 3, rows 2 and 1 go and the transposed
                    ' block moves up to A1.
                    For i = statcnts - 1 To 1 Step -1
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                    Next
                    Try
                        ' After the transpose, row n holds field n, so these rows are fixed field
                        ' positions. For example B9 is PIN, B24 the service tax division code and
                        ' B33:B45 run from Mobile Numbers to This Year Begin Date. They are
                        ' right-aligned as values.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            .Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            .Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            .Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            .Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            .Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B45").Select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            .Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            .Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        End With
                    Catch
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    ' SplitColumn 1 with SplitRow 0, followed by FreezePanes, freezes only the
                    ' label column A.
                    With Globals.ThisAddIn.Application.ActiveWindow
                        .SplitColumn = 1
                        .SplitRow = 0
                    End With
                    Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        ' Regn_Config_Info_Gen runs while the report sheet is active; any error
                        ' from it is ignored.
                        Regn_Config_Info_Gen()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Copies A1:B17 from the sheet named by Act_SheetName_Dup to A58, leaving
                        ' row 57 blank under the 56 transposed rows. Act_SheetName_Dup is not set
                        ' in this method. If that sheet does not exist, this whole block is
                        ' skipped.
                        Globals.ThisAddIn.Application.Sheets(Act_SheetName_Dup).Select()
                        Globals.ThisAddIn.Application.Range("A1:B17").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Act_SheetName).Select()
                        Globals.ThisAddIn.Application.Range("A58").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        Globals.ThisAddIn.Application.Range("B1").Select()
                        Globals.ThisAddIn.Application.Sheets(Act_SheetName_Dup).Select()
                        ' Clears copy mode so the copied range's marquee is gone before its sheet
                        ' is deleted.
                        Globals.ThisAddIn.Application.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                        ' Goes back to the report sheet so it is active when the method ends.
                        Globals.ThisAddIn.Application.Sheets(Act_SheetName).Select()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    ' A formatting failure leaves the sheet as it stands but still closes the
                    ' progress window and turns alerts back on.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
            Catch ex As Exception
                ' Reached by errors that escape the inner blocks, such as a failed QueryTable
                ' refresh; only the progress window is closed.
                EndProgressBar()
            End Try
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
