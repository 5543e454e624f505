' Builds an overdue-receivables audit sheet. It asks Tally for its Overdue Receivables report over
' the year span in gReMinVal and gReMaxVal, parses the returned XML into the DGV_OverDue grid, and
' copies the grid onto a new worksheet in the active workbook. The grid is the only hand-off
' between parsing and the sheet: its header texts become row 1, and its cells reach the sheet
' through the clipboard. After formatting, rows whose column G value is under 45 are filtered and
' deleted. A sheet left with no data rows is reduced to a single "No Records Found" cell.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices
Imports Microsoft.office.Interop
Imports Microsoft.office.Core
Imports System.IO

Imports System
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html


Imports System.Drawing
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Web
Imports System.Collections

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs as one pass with no return value. Every outcome, failures included, shows up as a
    ''' message box or as the contents of the new worksheet. Most steps swallow their own exceptions
    ''' so the later formatting still runs.
    ''' </summary>
    Private Sub OverDue_DebtorsGreaterThen45Days()
        ' Screen updating is switched off so the many Select calls below do not redraw Excel. The
        ' grid is cleared so rows from an earlier run do not reach the new sheet.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        DGV_OverDue.Rows.Clear()

        ' Ends up as the used-range row count of the output sheet, header included, and bounds the
        ' under-45 filter at the end.
        Dim tErrBal As Integer
        Dim tSelectedVAls As String
        Dim tDfltValues_ObYr As String
        Dim tSht_name As String
        Try

            tSelectedVAls = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' Both options build the same request. The period runs from 1 April of gReMinVal
                ' to 31 March of gReMaxVal, so years Y and Y+1 give 01/04/Y to 31/03/Y+1. If
                ' neither option is checked, no new request is built here.
                If Me.Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Receivables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Me.Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Receivables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                ' The request text is stored in gReSecFld just before the parameterless
                ' Response_TallyRequest call that returns the reply.
                gReSecFld = RequestXML
                tSelectedVAls = Nothing

                tSelectedVAls = Response_TallyRequest()

                Try
                    ' Removes every question mark from the reply. If the reply is Nothing, Replace
                    ' throws; the exception is swallowed, and the Nothing check below still stops
                    ' the run.
                    tSelectedVAls = tSelectedVAls.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' Any failure while requesting data ends the method here, after the progress bar
                ' is closed and screen updating is restored.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' A String compared with Nothing using = is also true for an empty string, so both a
            ' missing reply and an empty reply stop here.
            If tSelectedVAls = Nothing Then
                EndProgressBar()
                MessageBox.Show("Debtors - Bill Wise OS > 45 Days: No data received from Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                Dim tXMLReport As New System.Xml.XmlDocument
                Try
                    tXMLReport.Load(New System.IO.StringReader(tSelectedVAls))
                Catch ex As Exception
                    ' When the reply does not parse as XML, GetNewXMLFile is given the raw text
                    ' and the document is reloaded from test_Db.XML under pfFolderPath. A failure
                    ' there drops to the outer handler below.
                    GetNewXMLFile(tSelectedVAls)
                    tXMLReport.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The path is absolute, so this yields at most the root element, and only when
                ' that element is named ENVELOPE. Any other root produces no rows.
                Dim XmlNodes As Xml.XmlNodeList = tXMLReport.DocumentElement.SelectNodes("/ENVELOPE")

                Dim TDate As String = Nothing

                ' Each XML field gets its own list, and all seven are later read with the same
                ' index j. Their alignment therefore depends on every bill carrying each element
                ' once and in the same order.
                Dim BDate As New ArrayList

                Dim TRef As String = Nothing

                Dim BRef As New ArrayList

                Dim TReportingTo As String = Nothing

                Dim BReportingTo As New ArrayList
                Dim TOP As String = Nothing
                Dim BOP As New ArrayList
                Dim tdue As String = Nothing
                Dim tbdue As New ArrayList
                Dim tOD As String = Nothing
                Dim tbOD As New ArrayList
                Dim OD As String = Nothing
                Dim bOD As New ArrayList

                For Each XmlNode2 As Xml.XmlNode In XmlNodes
                    For Each ChildNode1 As Xml.XmlNode In XmlNode2.SelectNodes("BILLFIXED/BILLDATE")
                        Try
                            TDate = ChildNode1.InnerText
                            BDate.Add(TDate)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each ChildNode1 As Xml.XmlNode In XmlNode2.SelectNodes("BILLFIXED/BILLREF")
                        Try
                            TRef = ChildNode1.InnerText
                            BRef.Add(TRef)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each ChildNode1 As Xml.XmlNode In XmlNode2.SelectNodes("BILLFIXED/BILLPARTY")
                        Try
                            TReportingTo = ChildNode1.InnerText
                            BReportingTo.Add(TReportingTo)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each ChildNode1 As Xml.XmlNode In XmlNode2.SelectNodes("BILLOP")
                        Try
                            TOP = ChildNode1.InnerText
                            BOP.Add(TOP)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each ChildNode1 As Xml.XmlNode In XmlNode2.SelectNodes("BILLCL")
                        Try
                            tdue = ChildNode1.InnerText
                            tbdue.Add(tdue)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each ChildNode1 As Xml.XmlNode In XmlNode2.SelectNodes("BILLDUE")
                        Try
                            tOD = ChildNode1.InnerText
                            tbOD.Add(tOD)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each ChildNode1 As Xml.XmlNode In XmlNode2.SelectNodes("BILLOVERDUE")
                        Try
                            OD = ChildNode1.InnerText
                            bOD.Add(OD)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The row count comes from BILLDATE alone. A shorter list makes its index
                    ' raise ArgumentOutOfRangeException, which the per-cell Try swallows, leaving
                    ' that cell blank; extra entries in longer lists are dropped. Cells 0 to 6
                    ' take date, reference, party, BILLOP, BILLCL, BILLDUE and BILLOVERDUE.
                    For j As Integer = 0 To XmlNode2.SelectNodes("BILLFIXED/BILLDATE").Count - 1
                        DGV_OverDue.Rows.Add()
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(0).Value = BDate(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(1).Value = BRef(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(2).Value = BReportingTo(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(3).Value = BOP(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(4).Value = tbdue(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(5).Value = tbOD(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(6).Value = bOD(j)
                        Catch ex As Exception
                        End Try

                    Next
                Next

            Catch ex As Exception
                ' A load or parse failure ends the method with a message before any worksheet has
                ' been added.
                EndProgressBar()
                MessageBox.Show("Error in reading Tally data: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' With no grid rows, a sheet is still added and marked with a bold "No Records Found",
            ' and Exit Sub skips all later steps. If naming the sheet throws, the empty catch lets
            ' execution fall through to the formatting below instead.
            If DGV_OverDue.RowCount = 0 Then
                ' The second argument of Worksheets.Add is After, so the new sheet lands right
                ' after the active one and becomes the sheet every later ActiveSheet call works
                ' on.
                Dim ObjNewSht As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                tSht_name = "LL_DebtOutstandingGr45days"
                Try
                    ' ListOfSheetNames supplies the suffix for the new sheet's name, which is
                    ' prefixed with Vch_.
                    tDfltValues_ObYr = ListOfSheetNames(tSht_name)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & tDfltValues_ObYr
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub
                Catch
                End Try
            Else
                Dim ObjNewSht As Object
                Try
                    ObjNewSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    ' If placing the sheet after the active one fails, a plain Add inserts it
                    ' before the active sheet, Excel's default position.
                    ObjNewSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try

                tSht_name = "LL_DebtOutstandingGr45days"
                Try
                    tDfltValues_ObYr = ListOfSheetNames(tSht_name)

                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & tDfltValues_ObYr

                Catch
                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 takes the grid's header texts. The clipboard copy below is set to exclude
                ' headers, so they are not written twice.
                For I As Integer = 0 To DGV_OverDue.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1) = DGV_OverDue.Columns(I).HeaderText.ToString
                Next
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    DGV_OverDue.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_OverDue.SelectAll()
                    ' The selected grid cells are taken as tab-separated Unicode text and put on
                    ' the clipboard. Excel's Paste then splits them into cells.
                    Dim tDGrid As String = TryCast(DGV_OverDue.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(tDGrid, TextDataFormat.UnicodeText)
                    ' The target starts at A2 because row 1 holds headers. It ends at the column
                    ' ConvertToLetter gives for the column count, on row RowCount + 1; for
                    ' example, 10 grid rows fill rows 2 to 11.
                    .Range("A2:" & ConvertToLetter(Me.DGV_OverDue.ColumnCount) & DGV_OverDue.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected before FreezePanes is set, so the panes freeze above it and
                ' the header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                'Set Column Width
                Dim CellWidth As Object
                ' Each used column is checked after the autofit. Any column wider than 80 is
                ' capped at 80 and set to wrap, so long values stay within that width.
                For CellWidth = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, CellWidth + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, CellWidth + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, CellWidth + 1).select()
                Next

            End If
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Column A (bill date) is right aligned, B and C (reference and party) are left
                ' aligned, and D to G, the amount and overdue columns, are right aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.office.Interop.Excel.XlHAlign.xlHAlignRight
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Turns on AutoFilter from A1; the under-45 filter at the end relies on the
                    ' sheet's filter.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try

                    ' If the first five cells of row 2 are all empty, the sheet is treated as
                    ' holding no data and wiped down to a single "No Records Found" cell.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            ' Excel prompts stay suppressed from here on, and screen updating is switched off
            ' again for the remaining selections.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            EndProgressBar()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()
                ' Columns D and E, the BILLOP and BILLCL values, get Excel's built-in Comma number
                ' style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' Runs after the outer Try, so it also runs when formatting failed. Because the count
        ' includes the header, data sits in rows 2 to tErrBal.
        tErrBal = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("G" & tErrBal + 1 & "").Select()
            ' A temporary MIN formula just below column G finds the smallest BILLOVERDUE value.
            ' With tErrBal 11, it goes into G12 as =MIN(R[-10]C:R[-1]C), which covers G2:G11. The
            ' result is read back, and the helper cell is then cleared.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(R[-" & tErrBal - 1 & "]C:R[-1]C)"
            Dim tStr As String
            tStr = Globals.ThisAddIn.Application.ActiveSheet.Range("G" & tErrBal + 1 & "").Value
            Dim tInt As Integer
            ' The implicit String to Integer conversion throws on non-numeric text. The catch then
            ' skips the filter, the delete and ShowAllData.
            tInt = tStr
            Globals.ThisAddIn.Application.ActiveSheet.Range("G" & tErrBal + 1 & "").Select()
            Globals.ThisAddIn.Application.Selection.ClearContents
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Only when some row is under 45 are rows 2 to tErrBal selected, filtered on column G
            ' for values below 45, and deleted upward while the filter is on.
            If tInt < 45 Then

                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & tErrBal & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & tErrBal & "").AutoFilter(Field:=7, Criteria1:="<45", Operator:=Microsoft.office.Interop.Excel.XlAutoFilterOperator.xlAnd)
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.office.Interop.Excel.XlDirection.xlUp)
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Lifts the filter so every row left on the sheet is shown again.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception
        End Try


        Try

            ' Under late binding, an empty A2 compares equal to 0. So this fires when A2, C2 and
            ' D2 are all empty, as when the delete above removed every data row, and the sheet is
            ' then reset to "No Records Found".
            If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0 And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) Then

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try
    End Sub
End Class
