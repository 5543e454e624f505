' Builds two Excel reports for the T-CAAT add-in from a running Tally company. Overdue_Payables
' reads an XML export, fills DGV_OverduePayable with one row per bill and copies the grid through
' the clipboard onto a new "Vch_" sheet next to the active one. Unless the run is a rerun, it also
' records activity-log fields and calls TCAAT_AddTo_Table(1). OutStandingPayable and
' OutStandingReceiable each pass a ledger query and a sheet name to NetPendingBalances. That
' method runs the query over an ODBC DSN, drops the recordset onto a new sheet with a QueryTable
' and formats the balances. Both paths turn off screen updating at the start and call
' EndProgressBar on their error paths.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports PRISAREX_GRD.WinceDGVSelectionControl
Imports System.Xml
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in stages, each inside its own Try: build and read the request, parse the reply into
    ''' the grid, log the run, write the grid to a new sheet, then tidy or delete that sheet. Most
    ''' failures inside a stage are swallowed so that the next stage still runs. A failed request,
    ''' an empty reply or a failed parse ends the method early with a message.
    ''' </summary>
    Public Sub Overdue_Payables()
        ' The grid is emptied first because the rows below are added, not replaced, so a second
        ' run would otherwise append to the first.
        DGV_OverduePayable.Rows.Clear()
        DGV_OverduePayable.DataSource = Nothing
        ' Screen updating is turned off while the grid and sheet are built. The request-error
        ' Catch and the final Catch turn it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim tally_response As String = Nothing
        Try
            RequestXML = Nothing
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The report period runs from 1 April of year gReMinVal to 31 March of year
                    ' gReMaxVal, and ShowOpBillAmt is set to Yes. Both radio buttons build the
                    ' same text. If neither is checked, RequestXML stays Nothing.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & gReMaxVal & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & gReMaxVal & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                ' The request text is kept in gReSecFld, which is copied to ALgReSecFld for the
                ' activity log further down.
                gReSecFld = RequestXML
                tally_response = Nothing
                ' The reply is read from GlobalVariable1.Response_TallyRequest. The request built
                ' above is not passed to it as an argument here.
                tally_response = GlobalVariable1.Response_TallyRequest
                Try
                    ' Every question mark is removed from the reply before parsing. If the reply
                    ' is Nothing, Replace throws and the empty Catch leaves it Nothing, so the
                    ' empty-reply check below catches it.
                    tally_response = tally_response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Reached if building or reading the request throws. Screen updating is restored
                ' before leaving.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic, comparing a String to Nothing is also true for an empty string. So
            ' a missing or empty response ends the run here, with a message and no sheet.
            If tally_response = Nothing Then
                EndProgressBar()
                MessageBox.Show("Overdue Payables: No response received", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                Dim myNode As XmlNode
                Dim xmlDoc As New XmlDocument()
                Try
                    ' If the text does not parse, the response is passed to GetNewXMLFile and the
                    ' document is reloaded from test_Db.XML under pfFolderPath. If that load also
                    ' fails, the outer Catch ends the progress bar, shows the error and ends the run.
                    xmlDoc.Load(New StringReader(tally_response))
                Catch ex As Exception
                    GetNewXMLFile(tally_response)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim root = xmlDoc.DocumentElement
                ' The path is absolute, so it matches only a root element named ENVELOPE. Any
                ' other root gives an empty list, no rows are added, and the run takes the "No
                ' Records Found" sheet path.
                Dim nodeList As XmlNodeList = root.SelectNodes("/ENVELOPE")
                Dim billdeta As String = Nothing
                ' Seven parallel lists are filled, one per field, and each row is later built by
                ' taking the same index from every list. This pairing relies on the reply listing
                ' each field once per bill, in the same order.
                Dim bill_det As New ArrayList
                Dim billparti As String = Nothing
                Dim bill_part As New ArrayList
                Dim billreb As String = Nothing
                Dim bill_rebnd As New ArrayList
                Dim billoperj As String = Nothing
                Dim billoper As New ArrayList
                Dim billclase As String = Nothing
                Dim bil_clase As New ArrayList
                Dim billduesrca As String = Nothing
                Dim bil_due As New ArrayList
                Dim billoverd As String = Nothing
                Dim bill_over As New ArrayList

                ' nodeList holds at most the root element, so this loop runs once or not at all.
                For Each myNode In nodeList
                    ' BILLDATE, BILLREF and BILLPARTY come from the BILLFIXED children of
                    ' ENVELOPE. BILLOP, BILLCL, BILLDUE and BILLOVERDUE are read as direct
                    ' children of ENVELOPE.
                    Dim node As XmlNodeList = myNode.SelectNodes("BILLFIXED/BILLDATE")
                    For Each node1 As XmlNode In node
                        Try
                            billdeta = node1.InnerText
                            bill_det.Add(billdeta)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim node2 As XmlNodeList = myNode.SelectNodes("BILLFIXED/BILLREF")
                    For Each node3 As XmlNode In node2
                        Try
                            billparti = node3.InnerText
                            bill_part.Add(billparti)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim name_par As XmlNodeList = myNode.SelectNodes("BILLFIXED/BILLPARTY")
                    For Each node4 As XmlNode In name_par
                        Try
                            billreb = node4.InnerText
                            bill_rebnd.Add(billreb)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim node5 As XmlNodeList = myNode.SelectNodes("BILLOP")
                    For Each node6 As XmlNode In node5
                        Try
                            billoperj = node6.InnerText
                            billoper.Add(billoperj)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim node7 As XmlNodeList = myNode.SelectNodes("BILLCL")
                    For Each node8 As XmlNode In node7
                        Try
                            billclase = node8.InnerText
                            bil_clase.Add(billclase)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim prim_naratio As XmlNodeList = myNode.SelectNodes("BILLDUE")
                    For Each node9 As XmlNode In prim_naratio
                        Try
                            billduesrca = node9.InnerText
                            bil_due.Add(billduesrca)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim node10 As XmlNodeList = myNode.SelectNodes("BILLOVERDUE")
                    For Each node11 As XmlNode In node10
                        Try
                            billoverd = node11.InnerText
                            bill_over.Add(billoverd)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The row count comes from the number of BILLDATE nodes. A shorter list leaves
                    ' its cells empty: with three dates but two BILLOVERDUE values, index 2 is out
                    ' of range in bill_over, the Catch swallows it and column 6 of the third row
                    ' stays blank. Extra values in a longer list are dropped.
                    For jk = 0 To node.Count - 1
                        DGV_OverduePayable.Rows.Add()
                        Try
                            ' RowCount - 1 targets the grid's last row. Columns 0 to 6 take date,
                            ' reference, party, BILLOP, BILLCL, BILLDUE and BILLOVERDUE in that
                            ' order, which is also the order of sheet columns A to G after the
                            ' paste.
                            DGV_OverduePayable.Rows(DGV_OverduePayable.RowCount - 1).Cells(0).Value = bill_det(jk)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverduePayable.Rows(DGV_OverduePayable.RowCount - 1).Cells(1).Value = bill_part(jk)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverduePayable.Rows(DGV_OverduePayable.RowCount - 1).Cells(2).Value = bill_rebnd(jk)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverduePayable.Rows(DGV_OverduePayable.RowCount - 1).Cells(3).Value = billoper(jk)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverduePayable.Rows(DGV_OverduePayable.RowCount - 1).Cells(4).Value = bil_clase(jk)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverduePayable.Rows(DGV_OverduePayable.RowCount - 1).Cells(5).Value = bil_due(jk)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverduePayable.Rows(DGV_OverduePayable.RowCount - 1).Cells(6).Value = bill_over(jk)
                        Catch ex As Exception

                        End Try


                    Next

                Next

            Catch ex As Exception
                ' A parse failure, including a failed reload of test_Db.XML, ends the run here
                ' without creating a sheet.
                EndProgressBar()
                MessageBox.Show("Overdue Payables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' GFName is both the function name stored for the log and the value passed to
            ' ListOfSheetNames to build the sheet name.
            GFName = "LL_Overdue_Payables"
            Try
                ' When TCAAT_Rerun_Status is "Yes", nothing is logged. Otherwise the company name,
                ' report name, request fields and the active workbook name, sheet name and path
                ' are captured, each in its own Try so a failure leaves that variable as it was,
                ' and then TCAAT_AddTo_Table(1) is called.
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try
                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try
                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try
                    TCAAT_AddTo_Table(1)

                End If
            Catch ex As Exception

            End Try
            ' An empty grid still gets a sheet, holding only a bold "No Records Found" in A1, and
            ' the method leaves at once. If naming or writing fails, the Catch lets the formatting
            ' steps below run on that sheet instead.
            If DGV_OverduePayable.RowCount = 0 Then

                ' Worksheets.Add with only the After argument puts the new sheet right after the
                ' active one and makes it active, so every later ActiveSheet call refers to it.
                Dim wrk_shr As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim s_ind_name As String = GFName
                Try
                    Dim wr_Sh_NAm_ind As String
                    wr_Sh_NAm_ind = ListOfSheetNames(s_ind_name)
                    ' The sheet name is "Vch_" followed by what ListOfSheetNames returns for
                    ' GFName.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & wr_Sh_NAm_ind
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub
                Catch ex As Exception

                End Try
            Else
                Try

                    Dim wrk_shr As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    ' If adding after the active sheet fails, Add with no arguments inserts the
                    ' new sheet before the active sheet instead.
                    Dim wrk_shr As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try

                Dim s_ind_nam As String = GFName
                Try

                    Dim wr_Sh_NAm As String
                    wr_Sh_NAm = ListOfSheetNames(s_ind_nam)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & wr_Sh_NAm
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 gets the grid's column header texts, one per column, starting at A.
                For sh_col = 0 To DGV_OverduePayable.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, sh_col + 1) = DGV_OverduePayable.Columns(sh_col).HeaderText.ToString
                Next
                Dim xlActiveSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim ExcelApp_Add_moSheet As Object = xlActiveSheet
                ExcelApp_Add_moSheet.Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid reaches Excel as text through the clipboard. With header text excluded
                ' and all cells selected, the copy is tab-separated Unicode text, and Paste
                ' spreads it over one cell per grid cell. The user's clipboard is overwritten and
                ' then cleared.
                DGV_OverduePayable.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_OverduePayable.SelectAll()
                Dim dataInClipboard As String = TryCast(DGV_OverduePayable.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)
                ' The target starts at A2, below the headers, and ends at row RowCount + 1. With
                ' 10 grid rows the paste covers rows 2 to 11, up to the column ConvertToLetter
                ' gives for the column count.
                ExcelApp_Add_moSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_OverduePayable.ColumnCount) & DGV_OverduePayable.RowCount + 1, misValue).Select()
                ExcelApp_Add_moSheet.Paste()
                Clipboard.Clear()
                ExcelApp_Add_moSheet = Nothing
                releaseObject1(xlActiveSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .VerticalAlignment = XlVAlign.xlVAlignTop
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes the rows above it, so the header row
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Any column still wider than 80 after AutoFit is capped at 80 and set to wrap
                ' text, so long values grow in height instead of width.
                For l = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1).select
                Next
            End If
            Try
                ' Column A is aligned right, B and C left, and D to G right.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter from A1 applies to the block around it, giving the header row
                    ' filter buttons.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' A sheet whose first data row is blank in A to E is treated as empty. The
                    ' whole sheet is cleared and marked "No Records Found"; A1:XFD1048576 spans
                    ' every cell of a worksheet at the current Excel grid size.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            ' DisplayAlerts is turned off so that the Delete below does not ask for confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' If A1 holds text, such as a header, the comparison below throws, because VB converts
            ' the text to a number to compare it with 0. The empty Catch then keeps the sheet.
            Try
                ' VariantType.Empty has the value 0, so this compares A1 with 0. An empty A1 also
                ' compares equal. The sheet deleted is the new "Vch_" sheet, the active one.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    Globals.ThisAddIn.Application.ActiveSheet.Delete()
                    EndProgressBar()
                    MessageBox.Show("Overdue Payables: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

            Catch ex As Exception

            End Try
            Try
                ' A second blank check: if A2 compares equal to 0 (which an empty A2 also does)
                ' and C2 and D2 are empty, the sheet is cleared to "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0 And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            ' EndProgressBar runs here and again at the end of the block.
            EndProgressBar()
            Try
                ' Columns D and E, which hold the BILLOP and BILLCL values, get Excel's Comma
                ' number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
        Catch ex As Exception
            ' Catches anything no inner Try handled, shows its message and restores screen
            ' updating.
            EndProgressBar()
            MessageBox.Show("Overdue Payables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Outstanding: net pending payables. Lists the Sundry Creditors ledgers that close with a
    ''' credit balance (Name, Opening Balance, On Account, Closing Balance) on a new sheet; the
    ''' caller adds parent and primary group in F:G and sorts on the balance in D.
    ''' </summary>
    Public Sub OutStandingPayable()
        NetPendingBalances("Select $Name as [Name], $OpeningBalance as [Opening Balance], $_OnAccountValue as [On Account], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Creditors' And $_ClosingBalance > 0", "LL_NetPendingPayables")
    End Sub

    ''' <summary>
    ''' Outstanding: net pending receivables, the Sundry Debtors ledgers that close with a debit
    ''' balance, laid out as OutStandingPayable does.
    ''' </summary>
    Public Sub OutStandingReceiable()
        NetPendingBalances("Select $Name as [Name], $OpeningBalance as [Opening Balance], $_OnAccountValue as [On Account], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And $_ClosingBalance < 0", "LL_NetPendingReceivables")
    End Sub

    ''' <summary>
    ''' Runs Query against Tally's ODBC driver and writes the result to a new sheet named SheetName.
    ''' If either the connection or the query fails, the same message says that Tally is not open,
    ''' and the method leaves with screen updating restored.
    ''' </summary>
    Private Sub NetPendingBalances(ByVal Query As String, ByVal SheetName As String)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim objADO As Object = Nothing
        Dim RS As Object = Nothing
        Try
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN is chosen to
            ' match, since a process can only load an ODBC driver of its own bitness.
            If IntPtr.Size = 4 Then
                objADO = CreateObject("ADODB.Connection")
                objADO.Open("DSN=TallyODBC_9000;")
            ElseIf IntPtr.Size = 8 Then
                objADO = CreateObject("ADODB.Connection")
                objADO.Open("DSN=TallyODBC64_9000;")
            End If
            RS = CreateObject("ADODB.Recordset")
            ' CursorLocation 3 is adUseClient, and Open with 1 and 3 asks for adOpenKeyset and
            ' adLockOptimistic.
            RS.CursorLocation = 3
            RS.Open(Query, objADO, 1, 3)
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        Try
            ' The new sheet goes after the active one and becomes active. If SheetName is taken or
            ' rejected, Now.Millisecond (0 to 999) is appended, as in LL_NetPendingPayables_437.
            ' If that name clashes too, the error reaches the outer Catch.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName & "_" & Now.Millisecond
            End Try
            CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The QueryTable reads the recordset into the sheet from A1, with field names in row
            ' 1. The connection is closed only after Refresh has copied the data.
            Dim oQuery_Table As Excel.QueryTable = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=RS, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
            oQuery_Table.Refresh()
            objADO.Close()
            objADO = Nothing
            With Globals.ThisAddIn.Application.ActiveSheet
                ' Fixed labels overwrite the headers the QueryTable wrote.
                .Cells(1, 1).Value = "Name"
                .Cells(1, 2).Value = "Opening Balance"
                .Cells(1, 3).Value = "On Account"
                .Cells(1, 4).Value = "Closing Balance"
                ' The data starts at A1, so the UsedRange row count is the last row. A count below
                ' 2 means only headers came back, and the sheet is cleared to "No Records Found".
                Dim LastRow As Integer = .UsedRange.Rows.Count
                If LastRow < 2 Then
                    .Cells.ClearContents()
                    .Cells(1, 1).Value = "No Records Found"
                    .Cells(1, 1).Font.Bold = True
                    .Columns("A:A").EntireColumn.AutoFit()
                    EndProgressBar()
                    Exit Sub
                End If
                ' Amounts are shown without their Dr/Cr sign, so the largest balance sorts first.
                For r As Integer = 2 To LastRow
                    For c As Integer = 2 To 4
                        ' IsNumeric skips blank and text cells, leaving them unchanged; for
                        ' example, -1500.5 becomes 1500.5.
                        If IsNumeric(.Cells(r, c).Value) Then .Cells(r, c).Value = Math.Abs(CDbl(.Cells(r, c).Value))
                    Next
                Next
                .Tab.ColorIndex = 33
                .Cells(1, 1).EntireRow.Font.Bold = True
                .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                ' Columns B to D, the three amount columns, get Comma style and right alignment.
                .Columns("B:D").Style = "Comma"
                .Columns("B:D").HorizontalAlignment = XlHAlign.xlHAlignRight
                .Columns.AutoFit()
            End With
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
            ' A failure after the sheet exists leaves the sheet as far as it got and only ends the
            ' progress bar.
            EndProgressBar()
        End Try
        EndProgressBar()
    End Sub
End Class
