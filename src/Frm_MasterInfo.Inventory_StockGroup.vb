' Builds a stock group summary sheet in the active Excel workbook from two reads of the same
' accounting data. Inventory_StockGroup first reads the stock group names over ODBC. It then sends
' an XML export request for the Stock Summary report through GlobalVariable1 and parses the reply.
' Each display name in the reply is paired by position with a closing quantity, rate and amount,
' and only names found in the ODBC list become rows of DGV_Display1. The grid is pasted through
' the clipboard onto a new sheet after the active one and formatted, and the form then closes;
' GlobalVariable1 carries shared state such as RequestXML, GFName and pfFolderPath between these
' steps.
Imports Microsoft.Office.Tools.Ribbon
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Math
Imports Microsoft.Office.Core
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Management
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Data.SqlClient
Imports System.Net.Mime.MediaTypeNames
Imports System.Net.WebRequestMethods
Imports System.Xml
Imports Newtonsoft.Json
Imports System.Net.Mail
Imports System.Drawing
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Threading.Thread
Imports Newtonsoft.Json.Linq
Imports Mixpanel
Imports System.Windows.Media
Imports WINCER_GRD
Imports WINCER_TAB
Imports WINCER_Tab.CustomTabControl
Imports System.Reflection
Imports WINCER_PF
Imports System.Text.RegularExpressions.Regex
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports CellFormat = DocumentFormat.OpenXml.Spreadsheet.CellFormat
Imports Font = DocumentFormat.OpenXml.Spreadsheet.Font
Imports Fill = DocumentFormat.OpenXml.Spreadsheet.Fill
Imports Alignment = DocumentFormat.OpenXml.Spreadsheet.Alignment
Imports Microsoft.Office.Core.MsoTextOrientation
Imports WINCER_TAB.WINCER_Tab_TallyMirror
Imports Excel = Microsoft.Office.Interop.Excel
Imports Font2 = System.Drawing.Font
Imports Microsoft.Win32.TaskScheduler
Imports System.Data.Odbc
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools
Imports Microsoft

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every failure before the worksheet is built ends with EndProgressBar and Exit Sub, which
    ''' leaves the form open. Me.Close is reached only when both reads and the sheet building
    ''' finish, including the case where no rows matched.
    ''' </summary>
    Public Sub Inventory_StockGroup()
        ' Holds the cleaned stock group names from the ODBC query. It acts as a filter, so a name
        ' in the XML reply becomes a grid row only if it appears here.
        Dim StockArrayList As New ArrayList
        WINCER_PF.processThread.Show("Loading Stock Group Results...Please Wait")
        Try
            Dim cnn As New OdbcConnection
            Dim dt As New DataTable
            Dim query_cmd As String
            Try
                ' The DSN is chosen by process bitness: a pointer size of 4 means 32-bit and 8
                ' means 64-bit. With any other size, cnn has no connection string and Open throws.
                ' The outer handler then reports the error and exits before any grid rows are
                ' added.
                If IntPtr.Size = 4 Then
                    cnn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                ElseIf IntPtr.Size = 8 Then
                    cnn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                End If
            Catch ex As Exception
            End Try
            ' Reads only the Name field of every stock group. Column 0 of each result row is
            ' therefore the group name.
            query_cmd = "Select $Name from StockGroup"
            cnn.Open()
            Dim adapter As New OdbcDataAdapter(query_cmd, cnn)
            Try
                ' The connection is closed in Finally whether Fill succeeds or throws. A throw
                ' still reaches the outer handler, which shows the connection error.
                adapter.Fill(dt)
            Finally
                cnn.Close()
            End Try

            StockArrayList.Clear()
            For Each row As DataRow In dt.Rows
                ' "?" and double quotes are stripped here. The XML reply also loses "?" and &quot;
                ' further down, so both sides are cleaned the same way and Contains can match
                ' them.
                StockArrayList.Add(row(0).ToString().Replace("?", "").Replace("""", ""))
            Next
        Catch ex As Exception
            ' This handler catches a failed Open, a missing connection string and any Fill error
            ' alike, and all of them get the same connection message.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            Dim SimpleTB As String = Nothing
            ' RequestXML is cleared and then filled with the export envelope just before
            ' Response_TallyRequest is called, and this order is kept. SimpleTB holds the raw
            ' reply for the rest of the method.
            GlobalVariable1.RequestXML = Nothing

            Try
                ' Asks for the Stock Summary report in XML with EXPLODEFLAG set to YES. It also
                ' sets IsItemWise to NO through an inline report modification.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""YES""><ADD>SET: IsItemWise:""NO""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                SimpleTB = Nothing
                SimpleTB = GlobalVariable1.Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws and the empty handler swallows it.
                    ' The check further down then ends the method.
                    SimpleTB = SimpleTB.Replace("?", "")
                Catch ex As Exception
                End Try

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' Screen updating is turned back on before the message, so Excel is not left
                ' frozen after a failed request.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic, comparing a String with = Nothing is also True for an empty string.
            ' An empty reply therefore exits here as well, without any message.
            If SimpleTB = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim request As String
                request = SimpleTB
                ' Encoded CR/LF entities and &quot; are dropped entirely, so values carry no line
                ' breaks or quote marks.
                Dim cleanRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                Dim cleaned As String = cleanRegex.Replace(request, "")
                SimpleTB = cleaned
            Catch ex As Exception
            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow. Turning it into a
                ' space lets doc.Load parse the text.
                SimpleTB = SimpleTB.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim doc As New XmlDocument
                Try
                    ' If the text still fails to parse, GetNewXMLFile is given the reply and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. That same
                    ' file is deleted near the end of the method.
                    doc.Load(New StringReader(SimpleTB))
                Catch ex As Exception
                    GetNewXMLFile(SimpleTB)
                    doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' An absolute path, so this matches only a root element named ENVELOPE. Any other
                ' root gives an empty list, no rows are added, and the No Record Found branch
                ' runs.
                Dim nodeList As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim FinalRate As String = ""
                Dim SearchItem As String = ""

                For Each node As XmlNode In nodeList
                    ' Counts the position of the current DSPACCNAME element. The inner loop uses
                    ' it to pick the DSPSTKCL element at the same position.
                    Dim ColourCount As Integer = 0
                    Dim ItemList As XmlNodeList = node.SelectNodes("DSPACCNAME")
                    For Each Itemnode As XmlNode In ItemList
                        SearchItem = ""
                        Try
                            SearchItem = Itemnode.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Dim subitemRateCount As Integer = 0
                        Try
                            ' Gathers every DSPSTKCL under any DSPSTKINFO of the envelope and
                            ' scans them all for each name. For example, the third DSPACCNAME
                            ' (ColourCount 2) takes its values from the third DSPSTKCL
                            ' (subitemRateCount 2).
                            Dim RatenodeList = node.SelectNodes("DSPSTKINFO/DSPSTKCL")
                            For Each nodesitemRate As XmlNode In RatenodeList
                                If ColourCount = subitemRateCount Then
                                    Dim FinalItemQty As String = Nothing
                                    Dim FinalItemRate As String = Nothing
                                    Dim FinalItemAmt As String = Nothing

                                    Try
                                        FinalItemQty = nodesitemRate.SelectSingleNode("DSPCLQTY").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        FinalItemRate = nodesitemRate.SelectSingleNode("DSPCLRATE").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        FinalItemAmt = nodesitemRate.SelectSingleNode("DSPCLAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' GFName is set on every match. The error message in the
                                    ' handler below shows it, and the sheet naming after the loop
                                    ' uses it.
                                    GlobalVariable1.GFName = "GroupSummary"

                                    Try
                                        ' Only names from the ODBC stock group list become rows.
                                        ' Other names in the reply are skipped, but they still
                                        ' move the position counter forward.
                                        If StockArrayList.Contains(SearchItem) Then
                                            ' The row is added before the cells are filled. If
                                            ' DSPCLQTY is missing, FinalItemQty is Nothing and the
                                            ' value is written without a minus sign.
                                            DGV_Display1.Rows.Add()
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = SearchItem
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = FinalItemQty
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = FinalItemRate
                                            ' The amount takes its sign from the quantity. For
                                            ' example, a quantity of "-5" with an amount of "1000"
                                            ' gives "-1000", while a positive quantity has any
                                            ' minus removed from the amount.
                                            If FinalItemQty IsNot Nothing AndAlso FinalItemQty.Contains("-") Then
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = "-" & FinalItemAmt
                                            Else
                                                ' If DSPCLAMTA was missing, FinalItemAmt is Nothing
                                                ' and this call throws. The empty handler swallows
                                                ' it, so the row keeps its first three cells and the
                                                ' amount cell stays blank.
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = FinalItemAmt.Replace("-", "")
                                            End If


                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                ' Counted for every DSPSTKCL, matched or not, so the positional
                                ' pairing stays aligned.
                                subitemRateCount = subitemRateCount + 1
                            Next
                        Catch ex As Exception
                        End Try
                        ' Moves the position forward even when DSPDISPNAME was missing, so the
                        ' names after it stay paired with the right DSPSTKCL.
                        ColourCount = ColourCount + 1
                    Next
                Next

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(GlobalVariable1.GFName & ":" & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
            GlobalVariable1.GFName = "GroupSummary"
            If DGV_Display1.RowCount = 0 Then
                ' The new sheet is added after the sheet that is active now and becomes the active
                ' sheet. ActiveSheet in the lines below therefore refers to it.
                Dim Ledgersheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets().Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sheetName = GlobalVariable1.GFName
                Try
                    ' A failed rename, such as a name already used in the workbook, is ignored and
                    ' the sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & sheetName
                Catch ex As Exception
                End Try

                Ledgersheet.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Else
                Dim Ledgersheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets().Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim sheetName = GlobalVariable1.GFName

                Try
                    ' The name that ListOfSheetNames returns for GroupSummary is used with the
                    ' Mst_ prefix. If that call throws, the sheet keeps its default name.
                    Dim Newsheet = GlobalVariable1.ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & Newsheet
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 gets the grid's column headers. The pasted data below leaves them out
                ' because it is copied without header text.
                For colIndex As Integer = 0 To DGV_Display1.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1) = DGV_Display1.Columns(colIndex).HeaderText.ToString
                Next
                Dim ExcelObj1 = Globals.ThisAddIn.Application.ActiveSheet
                Dim MissingValue = System.Type.Missing
                With ExcelObj1
                    .Range("A1", MissingValue).EntireRow.Font.Bold = True
                    ' The grid is copied as Unicode text through the system clipboard and pasted
                    ' at A2. The clipboard's previous contents are replaced and then cleared.
                    DGV_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display1.SelectAll()
                    Dim dataObj As DataObject = DGV_Display1.GetClipboardContent()
                    Dim strCopyData As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(strCopyData, TextDataFormat.UnicodeText)
                    ' The target runs from A2 to the last grid column and row plus one header row.
                    ' For example, 4 columns and 10 rows give A2:D11.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display1.ColumnCount) & DGV_Display1.RowCount + 1, MissingValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(ExcelObj1)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Each used column is autofitted first and then capped at width 80. A capped
                ' column gets wrapped text so long names stay readable.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If
            Try
                ' Columns are deleted from right to left (H, G, F, then E). Deleting in this order
                ' keeps each earlier deletion from shifting the letters of the columns still to be
                ' removed. Each delete is guarded separately, so one failure does not stop the
                ' rest.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                ' Column C holds the rate and column D holds the amount, as the grid cells were
                ' written. Both get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Whole columns B through F are right aligned. Column A, the group name, is left
                ' aligned just before.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' Row 1 is set back to left alignment. This overrides the centred header alignment
                ' applied earlier in the sheet building.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' The five cells are compared with = Nothing, and an empty cell passes this check.
                ' In the no-rows branch A2 is empty, so that sheet is cleared and ends with "No
                ' Records Found" in A1 instead of "No Record Found".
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
                ' Removes the file that the fallback XML load reads, so it does not remain after
                ' the report is built.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception
            End Try

            Me.Close()

        Catch ex As Exception
            ' Catches errors from the sheet building and shows them with the current GFName.
            ' DisplayAlerts is turned back on before the message.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(GlobalVariable1.GFName & ":" & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            GlobalVariable1.EndProgressBar()
        End Try
    End Sub
End Class
