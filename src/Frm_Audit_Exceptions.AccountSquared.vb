' Builds an exception report of ledgers whose debits equal their credits for the year, with no
' opening or closing balance. It asks Tally for a ledger-wise Trial Balance covering 01-Apr of
' GlobalVariable1.gReMinVal to 31-Mar of gReMaxVal, then loads the XML reply into
' DGV_AccountSquard. Rows that fail the test are blanked in the grid rather than removed. The grid
' is then copied through the clipboard onto a new worksheet, where blank rows are deleted and the
' layout is formatted. Shared state flows through form and global fields: RequestXML, gReSecFld,
' gFName and the Excel ActiveSheet, which each later step assumes is the sheet just added.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml
Imports System.Web
Imports Microsoft.Office.Tools.Excel
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.IO.StringWriter
Imports System.Data.Common


Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole report end to end: request, parse, filter, then export to Excel, with most
    ''' failures swallowed locally so that later formatting still runs.
    ''' </summary>
    Private Sub AccountSquared()


        ' Screen updating is switched off while the sheet is built; the error and no-data paths
        ' switch it back on before showing a message.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Clears any earlier run so that old ledgers do not mix with the new reply.
        DGV_AccountSquard.Rows.Clear()
        Dim GetVchData As String = Nothing
        RequestXML = Nothing
        Try
            ' Both branches build the same request; if neither option is checked, RequestXML stays
            ' Nothing and is still passed on.
            If (Rb_TallyGateway.Checked = True) Then
                ' Asks for the Trial Balance as XML with opening and transaction columns shown,
                ' not netted; the TDL block makes the report ledger-wise and sets its from and to
                ' dates from the two global year values.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowNett>No</DSPShowNett><DSPShowOpening>Yes</DSPShowOpening><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD>  SET: IsLedgerWise :""Yes""</ADD><ADD> SET: SVFROMDATE :""01-Apr-" + GlobalVariable1.gReMinVal + """</ADD><ADD> SET: SVTODATE :""31-Mar-" + GlobalVariable1.gReMaxVal + """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

            ElseIf (Rb_Custom.Checked = True) Then

                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowNett>No</DSPShowNett><DSPShowOpening>Yes</DSPShowOpening><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD>  SET: IsLedgerWise :""Yes""</ADD><ADD> SET: SVFROMDATE :""01-Apr-" + GlobalVariable1.gReMinVal + """</ADD><ADD> SET: SVTODATE :""31-Mar-" + GlobalVariable1.gReMaxVal + """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            End If
            ' The request reaches Response_TallyRequest only through the shared field gReSecFld,
            ' because that call takes no argument, so this assignment must come first.
            gReSecFld = RequestXML
            GetVchData = Nothing
            GetVchData = Response_TallyRequest()
            Try
                ' Strips every "?" from the reply before it is parsed; if the reply is Nothing,
                ' the resulting exception is ignored and the empty-reply check below handles it.
                GetVchData = GetVchData.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                ' HttpReplace is called here and again after this block; errors from either call
                ' are ignored.
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Any other failure while requesting is treated as a connection error: the progress
            ' bar ends, screen updating returns and the method stops.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End Try
        Try
            HttpReplace()
        Catch ex As Exception


        End Try
        ' Visual Basic treats a Nothing string as equal to "", so this test catches both a missing
        ' reply and an empty one.
        If GetVchData = "" Or GetVchData = Nothing Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True


            MessageBox.Show("A/cs Squard off during year: No data received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            Try

                Dim Doc As New System.Xml.XmlDocument
                ' Malformed XML makes Load throw; the outer catch near the end reports it to the
                ' user.
                Doc.Load(New StringReader(GetVchData))

                ' Selects the single root ENVELOPE node, so the outer loop runs once.
                Dim vchBatchAllocs As XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedgerName As String = ""
                Dim vchParts As String = ""
                Dim PartyName As String = ""

                For Each BatchNodes As XmlNode In vchBatchAllocs
                    Dim colno As Integer = 0
                    ' The DSPACCNAME and DSPACCINFO elements are separate sibling lists under
                    ' ENVELOPE, and the loops below pair them by position.
                    Dim BatchColl As XmlNodeList = BatchNodes.SelectNodes("DSPACCNAME")
                    For Each BatchList As XmlNode In BatchColl
                        LedgerName = ""
                        Try
                            ' A ledger without a DSPDISPNAME child keeps an empty name.
                            LedgerName = BatchList.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        ' Pairs the name with the info element at the same position. For the third
                        ' name, colno is 2, so only the DSPACCINFO where IN_Col reaches 2 is used;
                        ' every name rescans the whole info list.
                        Dim IN_Col As Integer = 0
                        Try
                            Dim InnerColl As XmlNodeList = BatchNodes.SelectNodes("DSPACCINFO")
                            For Each BillList As XmlNode In InnerColl
                                If (colno <> IN_Col) Then
                                Else
                                    Dim Closure_Open As String = ""
                                    Dim CloseCl As String = ""
                                    Dim DRamount As String = ""
                                    Dim CRAmount As String = ""
                                    Try
                                        ' Each of the four amounts stays "" when its tag is
                                        ' missing.
                                        Closure_Open = BillList.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DRamount = BillList.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        CRAmount = BillList.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        CloseCl = BillList.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_AccountSquard.Rows.Add()
                                    DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(0).Value = LedgerName
                                    ' The sign chooses the column: an opening amount with "-" goes
                                    ' to column 1 without the sign; any other value, including "",
                                    ' goes to column 2.
                                    If (Closure_Open.Contains("-") = True) Then
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(1).Value = Closure_Open.Replace("-", "")
                                    Else

                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(2).Value = Closure_Open

                                    End If
                                    ' The debit is stored without its minus sign and the credit is
                                    ' stored as received, so the two can be compared as text
                                    ' below.
                                    DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(3).Value = DRamount.Replace("-", "")
                                    DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(4).Value = CRAmount
                                    ' The closing balance is split the same way: a value with "-"
                                    ' goes to column 5 and any other value to column 6.
                                    If (CloseCl.Contains("-") = True) Then
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(5).Value = CloseCl.Replace("-", "")
                                    Else

                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(6).Value = CloseCl
                                    End If

                                    ' A row is kept only when debit equals credit as text and both
                                    ' opening and both closing cells are empty. For example, Dr
                                    ' "-5000.00" gives "5000.00", which matches Cr "5000.00", so
                                    ' the row is kept unless a closing amount such as "-200" fills
                                    ' column 5. The comparison is on text, so "5000" and "5000.00"
                                    ' do not match.
                                    If (DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(3).Value = DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(4).Value And DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(1).Value = "" And DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(2).Value = "" And DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(5).Value = "" And DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(6).Value = "") Then
                                    Else
                                        ' A failing row is blanked but stays in the grid; it is
                                        ' removed later by deleting sheet rows whose column A is
                                        ' empty.
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(0).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(1).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(2).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(3).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(4).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(5).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(6).Value = ""
                                    End If

                                    ' This also blanks rows with no debit and no credit. A ledger
                                    ' with every amount missing passes the test above, because ""
                                    ' equals "", but is cleared here.
                                    If (DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(3).Value = "" And DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(4).Value = "") Then

                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(0).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(1).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(2).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(3).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(4).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(5).Value = ""
                                        DGV_AccountSquard.Rows(DGV_AccountSquard.RowCount - 1).Cells(6).Value = ""
                                    Else

                                    End If

                                End If
                                IN_Col += 1
                            Next
                        Catch ex As Exception

                        End Try
                        colno += 1
                    Next
                Next
                ' Right-aligns every column except column 0, which holds the ledger names.
                For index As Integer = 1 To DGV_AccountSquard.Columns.Count - 1 Step 1
                    DGV_AccountSquard.Columns(index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
                gFName = "LL_AcsSquaredDuringYrs"

                ' The grid is empty only when the reply had no DSPACCNAME elements; blanked rows
                ' still count toward RowCount.
                If (DGV_AccountSquard.RowCount = 0) Then

                    Dim newSheet As Object
                    ' Worksheets.Add activates the new sheet, placed after the current one, so
                    ' every later ActiveSheet call refers to it.
                    newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    ' This branch takes the base name from GlobalVariable1.GFName, while the other
                    ' branch uses gFName.
                    Dim storeName As String = GlobalVariable1.GFName

                    Try
                        Dim find_val As String = ListOfSheetNames(storeName)
                        ' Excel raises an error when a sheet name is already in use; that error is
                        ' swallowed here, and the sheet keeps its default name.
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & find_val
                        Globals.ThisAddIn.Application.Range("A1").Select()

                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                        Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True

                        Exit Sub
                    Catch
                    End Try
                Else

                    Try
                        Dim newSheet As Object
                        newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                        Dim storeName As String = gFName

                        Try
                            Dim find_val As String = ListOfSheetNames(storeName)
                            Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & find_val
                        Catch
                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try

                        For colIndex As Integer = 0 To DGV_AccountSquard.Columns.Count - 1
                            ' Writes the grid's column headers into row 1.
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1) = DGV_AccountSquard.Columns(colIndex).HeaderText.ToString()
                        Next
                        Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                        Dim misValue As Object = System.Reflection.Missing.Value
                        With xlSheet
                            .Range("A1", misValue).EntireRow.Font.Bold = True
                            ' Copies the grid without headers as tab-separated Unicode text
                            ' through the system clipboard, so any content the user had on the
                            ' clipboard is overwritten and then cleared.
                            DGV_AccountSquard.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                            DGV_AccountSquard.SelectAll()
                            Dim strpath As String = TryCast(DGV_AccountSquard.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                            Clipboard.SetText(strpath, TextDataFormat.UnicodeText)
                            ' Pastes from A2 down to row RowCount+1, one row below the grid's
                            ' count to allow for the header; with 10 grid rows, the range ends on
                            ' row 11 in the column given by ConvertToLetter(ColumnCount).
                            .Range("A2:" & ConvertToLetter(DGV_AccountSquard.ColumnCount) & DGV_AccountSquard.RowCount + 1, misValue).Select()
                            .Paste()
                            Clipboard.Clear()
                        End With
                        ' The local reference to the sheet is handed to releaseObject1 once
                        ' pasting is done; later steps reach the sheet again through ActiveSheet.
                        releaseObject1(xlSheet)
                        With Globals.ThisAddIn.Application.ActiveSheet
                            .Tab.ColorIndex = 33
                            .columns.autofit
                            .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            .UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            .Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                            .Rows(2).Select()
                            ' Selecting row 2 before FreezePanes keeps the header row fixed while
                            ' scrolling.
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                            With Globals.ThisAddIn.Application.ActiveSheet
                                .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                                .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                                .cells(1, 1).EntireRow.font.bold = True
                            End With
                            .columns.autofit

                        End With
                        With Globals.ThisAddIn.Application.ActiveSheet
                            ' Despite its name, this holds the used column count; each column
                            ' wider than 80 is narrowed to 80.
                            Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count
                            For ColumnsCount As Integer = 0 To RowCount - 1
                                .cells(1, ColumnsCount + 1).entirecolumn.select
                                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                                End If
                                .cells(1, ColumnsCount + 1).select
                            Next
                        End With
                        Try
                            EmpCol()
                        Catch ex As Exception

                        End Try

                        Try
                        Catch ex As Exception

                        End Try

                        Try
                            ' Deletes the blanked rows. SpecialCells raises an error when there
                            ' are no blank cells, which is why this call is wrapped.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception

                        End Try

                        Try
                            ' Applies the Comma number style to the six amount columns, B to G.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' Turns on AutoFilter for the table whose header starts at A1.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try
                        Try
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try

                        Try
                            ' After the blank rows are deleted, an empty row 2 means no ledger
                            ' passed the test, so the sheet is cleared and shows only the message.
                            If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then

                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()

                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.Font.Bold = True


                            End If
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                        ' Alerts and screen updating are left off on this path.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                    Catch ex As Exception
                        ' A failure while building the sheet is reported, and then control still
                        ' reaches the EndProgressBar call below.
                        GlobalVariable1.EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("A/cs Squard off during year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If

                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                MessageBox.Show("A/cs Squard off during year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            ' On the normal path this repeats the call above; after the outer catch it is the only
            ' call that ends the progress bar.
            GlobalVariable1.EndProgressBar()
        End If
    End Sub

End Class
