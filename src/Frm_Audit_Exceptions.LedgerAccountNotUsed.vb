' Builds the "accounts not used" exception sheet from a Tally Trial Balance export.
' LedgerAccountNotUsed sends a ledger-wise trial balance request, parses the XML reply into the
' DGV_NotUsed grid, and keeps only accounts whose opening, debit, credit and closing amounts are
' all empty. The grid is then pasted into a new worksheet through the clipboard. Excel then trims
' the columns, drops the blanked rows and formats what remains. Shared fields carry state between
' steps: RequestXML, gReSecFld, GFName, and gReMinVal/gReMaxVal, which set the year range.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Linq
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json.Linq

Imports System.Xml
Imports System.Xml.Serialization

Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.InteropServices

Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json

Partial Public Class Frm_Audit_Exceptions
    ''' <summary>
    ''' Screen updating is turned off while the grid and sheet are built. The connection-error,
    ''' empty-response and outer parse-error paths turn it back on before showing their message.
    ''' </summary>
    Private Sub LedgerAccountNotUsed()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        DGV_NotUsed.Rows.Clear()
        Dim ResponseXML As String = Nothing
        ' RequestXML is a shared field, not a local. Resetting it means that if neither radio
        ' button is checked, Nothing is passed on instead of a request left over from an earlier
        ' run.
        RequestXML = Nothing
        Try
            If Rb_TallyGateway.Checked Then
                ' The static variables ask for opening, closing and transaction amounts and for
                ' all accounts. The TDL part changes the TrialBalance report to be ledger-wise
                ' without exploding groups. Its period runs from 01-Apr of gReMinVal to 31-Mar of
                ' gReMaxVal, with the years joined directly into the text.
                RequestXML = "<ENVELOPE>" &
            "<HEADER>" &
                        "<VERSION>1</VERSION>" &
                        "<TALLYREQUEST>Export</TALLYREQUEST>" &
                        "<TYPE>Data</TYPE>" &
                        "<ID>Trial Balance</ID>" &
                        "</HEADER>" &
            "<BODY>" &
            "<DESC>" &
            "<STATICVARIABLES>" &
            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
            "<DSPShowOpening>Yes</DSPShowOpening>" &
            "<DSPShowClosing>Yes</DSPShowClosing>" &
            "<DSPShowAllAccounts>Yes</DSPShowAllAccounts>" &
            "<DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL>" &
             "<TDLMESSAGE>" &
             "<REPORT NAME=" & Chr(34) & "TrialBalance" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
             "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
             "<ADD>  SET: IsLedgerWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
             "<ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & gReMinVal & Chr(34) & "</ADD>" &
             "<ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & gReMaxVal & Chr(34) & "</ADD>" &
             "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ElseIf Rb_Custom.Checked Then
                ' The text is the same as in the gateway branch, so the radio buttons only decide
                ' whether a request is built at all.
                RequestXML = "<ENVELOPE>" &
            "<HEADER>" &
                       "<VERSION>1</VERSION>" &
                       "<TALLYREQUEST>Export</TALLYREQUEST>" &
                       "<TYPE>Data</TYPE>" &
                       "<ID>Trial Balance</ID>" &
                       "</HEADER>" &
            "<BODY>" &
            "<DESC>" &
            "<STATICVARIABLES>" &
            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
            "<DSPShowOpening>Yes</DSPShowOpening>" &
            "<DSPShowClosing>Yes</DSPShowClosing>" &
            "<DSPShowAllAccounts>Yes</DSPShowAllAccounts>" &
            "<DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL>" &
             "<TDLMESSAGE>" &
             "<REPORT NAME=" & Chr(34) & "TrialBalance" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
             "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
             "<ADD>  SET: IsLedgerWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
             "<ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & gReMinVal & Chr(34) & "</ADD>" &
             "<ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & gReMaxVal & Chr(34) & "</ADD>" &
             "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            End If
            ' The request is copied into the shared field gReSecFld just before
            ' Response_TallyRequest, which is called with no arguments.
            gReSecFld = RequestXML
            ResponseXML = Nothing
            ResponseXML = Response_TallyRequest()
            Try
                ' If the response is Nothing, Replace throws and the empty Catch swallows it,
                ' leaving the Nothing for the check below. Removing every "?" character happens
                ' before the text is loaded as XML.
                ResponseXML = ResponseXML.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' A connection failure ends the run here: the progress bar is closed and screen
            ' updating restored before the message, so the grid stays cleared and no sheet is
            ' added.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        ' In Visual Basic, comparing a String to Nothing with = is true for both Nothing and "",
        ' so an empty reply also takes this branch.
        If ResponseXML = Nothing Or ResponseXML = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs Not Used: No data received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            Try
                Dim xmlDoc As New System.Xml.XmlDocument()
                ' Malformed XML makes Load throw, which lands in the outer Catch and shows the
                ' "A/cs Not Used" message.
                xmlDoc.Load(New System.IO.StringReader(ResponseXML))
                ' The absolute path returns the root only when it is named ENVELOPE. DSPACCNAME
                ' and DSPACCINFO are then read as its direct children.
                Dim List1 As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim strAccName As String = ""
                Dim strParticulars As String = ""
                Dim strVchType As String = ""
                ' xi counts DSPACCNAME entries within one envelope and starts again at 0 for each
                ' envelope.
                For Each xmlNode1 As XmlNode In List1
                    Dim xi As Integer = 0
                    Dim List1A As XmlNodeList = xmlNode1.SelectNodes("DSPACCNAME")
                    For Each xmlNode1A As XmlNode In List1A
                        strAccName = ""
                        Try
                            ' A name entry without DSPDISPNAME throws here, and strAccName stays
                            ' "".
                            strAccName = xmlNode1A.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim yi As Integer = 0

                        Try
                            ' Names and amounts are matched by position: the k-th DSPACCNAME pairs
                            ' with the k-th DSPACCINFO. For example, the name at xi = 1 only takes
                            ' the info block where yi = 1, so every info block is scanned for each
                            ' name.
                            Dim List1B As XmlNodeList = xmlNode1.SelectNodes("DSPACCINFO")
                            For Each xmlNode1B As XmlNode In List1B
                                If xi = yi Then
                                    Dim OpBal As String = Nothing
                                    Dim ClBal As String = Nothing
                                    Dim Debits As String = Nothing
                                    Dim Credits As String = Nothing
                                    Try
                                        ' Each amount is read separately, so a missing element
                                        ' leaves only that variable at Nothing.
                                        OpBal = xmlNode1B.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Debits = xmlNode1B.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Credits = xmlNode1B.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ClBal = xmlNode1B.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception
                                    End Try

                                    ' Every matched pair adds a grid row, even for accounts that
                                    ' are later blanked. The grid is therefore empty only when no
                                    ' name/info pair was found.
                                    DGV_NotUsed.Rows.Add()
                                    DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(0).Value = strAccName
                                    ' Minus signs are removed from opening, debit and closing
                                    ' amounts, so "-1500.00" becomes "1500.00". Credits are stored
                                    ' as received. Nothing becomes "" through If(x, "").
                                    DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(1).Value = If(OpBal, "").Replace("-", "")
                                    DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(2).Value = If(Debits, "").Replace("-", "")
                                    DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(3).Value = Credits
                                    DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(4).Value = If(ClBal, "").Replace("-", "")
                                    ' An account counts as not used only when all four amount
                                    ' cells are empty. It then keeps its name. Any amount blanks
                                    ' the whole row, including the name, and the empty column A
                                    ' later lets Excel delete that row.
                                    If DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(1).Value = "" And DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(2).Value = "" And DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(3).Value = "" And DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(4).Value = "" Then
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(0).Value = strAccName
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(1).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(2).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(3).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(4).Value = ""
                                    Else
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(0).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(1).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(2).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(3).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(4).Value = ""
                                    End If
                                    ' This runs after the used/unused choice, so a Profit & Loss
                                    ' A/c row is always blanked, even if it has no amounts.
                                    If strAccName.Contains("Profit & Loss A/c") Then
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(0).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(1).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(2).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(3).Value = ""
                                        DGV_NotUsed.Rows(DGV_NotUsed.RowCount - 1).Cells(4).Value = ""
                                    End If
                                End If
                                yi += 1
                            Next
                        Catch ex As Exception
                        End Try
                        xi += 1
                    Next
                Next
                ' Column 0 holds names and keeps its alignment. Every later column is
                ' right-aligned.
                For counter = 1 To DGV_NotUsed.Columns.Count - 1
                    DGV_NotUsed.Columns(counter).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
                ' GFName is the shared base name passed to ListOfSheetNames to build the new
                ' sheet's name.
                GFName = "LL_LedgerAccNotUsed"

                If DGV_NotUsed.RowCount = 0 Then
                    ' The new sheet is added after the active sheet and becomes the active one,
                    ' which the following lines rely on.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim dblName As String = GFName
                    Dim dblDeName As String
                    Try
                        dblDeName = ListOfSheetNames(dblName)
                        ' The sheet name is "Vch_" followed by the value returned by
                        ' ListOfSheetNames for GFName.
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + dblDeName
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                        Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        ' This exit skips the EndProgressBar calls below. If anything in this
                        ' block throws, control falls through to the EndProgressBar after the If
                        ' instead.
                        Exit Sub
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                        Dim dblName As String = GFName
                        Dim dblDeName As String
                        Try
                            dblDeName = ListOfSheetNames(dblName)
                            Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + dblDeName
                        Catch ex As Exception
                        End Try
                        Try
                            ' Delimiters runs after the sheet is named and before anything is
                            ' written to it.
                            Delimiters()
                        Catch ex As Exception
                        End Try
                        For counter = 0 To DGV_NotUsed.Columns.Count - 1
                            ' Row 1 gets the grid headers, so pasted data must begin at row 2.
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, (counter + 1)) = DGV_NotUsed.Columns(counter).HeaderText.ToString
                        Next
                        Dim oSheet As Object
                        oSheet = Globals.ThisAddIn.Application.ActiveSheet
                        With oSheet
                            .Range("A1").EntireRow.Font.Bold = True
                        End With

                        ' The copy leaves out headers because they are already written in row 1.
                        ' The clipboard's earlier contents are replaced and cleared after the
                        ' paste.
                        DGV_NotUsed.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        DGV_NotUsed.SelectAll()
                        Dim collectedData As String = TryCast(DGV_NotUsed.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(collectedData, TextDataFormat.UnicodeText)

                        With oSheet
                            ' The target spans ColumnCount columns and rows 2 through RowCount +
                            ' 1. For example, 40 grid rows fill down to row 41, blanked rows
                            ' included.
                            .Range("A2:" & ConvertToLetter(DGV_NotUsed.ColumnCount) & DGV_NotUsed.RowCount + 1).Select()
                            oSheet.Paste()
                        End With
                        Clipboard.Clear()

                        releaseObject1(oSheet)

                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        ' After autofit, each used column wider than 80 is capped at 80, so long
                        ' account names cannot make very wide columns.
                        For counter = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, counter + 1).entirecolumn.select()
                            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, counter + 1).select()
                        Next

                        ' Columns are deleted from right to left so each letter still points at
                        ' its column from the paste. Afterwards column A holds names and B holds
                        ' the opening-balance column, reduced to its header because only unused
                        ' accounts, which have empty amounts, keep a name.
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            ' Rows with an empty column A are those blanked in the grid: accounts
                            ' with any amount, plus Profit & Loss A/c. If no blank cell exists,
                            ' SpecialCells raises an error, which is swallowed here.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                            ' The Comma style is applied to B and C after the deletions, so it
                            ' targets the columns that remain.
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try

                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Try
                            ' An empty row 2 after the deletions means no unused account was
                            ' found. The whole sheet is then cleared and only "No Records Found"
                            ' is left.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                            End If
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Try
                            ' Selecting B2:G2 and widening the selection to whole columns
                            ' right-aligns columns B through G.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Catch ex As Exception
                        End Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                    Catch ex As Exception
                        ' Any failure while building the sheet is reported under the "A/cs Not
                        ' Used" title after the progress bar is closed and screen updating
                        ' restored.
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("A/cs Not Used: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If
                EndProgressBar()
            Catch ex As Exception
                ' This handler catches XML load and parse failures and any grid errors raised
                ' outside the inner handlers.
                MessageBox.Show("A/cs Not Used: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            EndProgressBar()
        End If
    End Sub

End Class
