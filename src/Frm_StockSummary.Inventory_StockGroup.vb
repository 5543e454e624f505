' Builds a stock group summary worksheet in the active Excel workbook. It first reads the list of
' stock group names over ODBC. It then requests an XML stock summary through
' Response_TallyRequest, cleans and parses it, and fills DGV_Display1 with one row per listed
' group. The grid is copied to a new sheet through the clipboard, and the sheet is then trimmed,
' formatted, filtered and checked for emptiness before the form closes. Most steps sit in their
' own empty Try/Catch, so a failing step is skipped and the rest still run; only a failed request,
' a parse failure or an outer error stop the method with a message.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.Windows.Forms.VisualStyles
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.IO
Imports System.IO.Stream
Imports System.ComponentModel
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Microsoft.Office.Core.MsoTriState
Imports System.Drawing.Color
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.Http
Imports WINCER_PF

Partial Public Class Frm_StockSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grouplist acts as a filter: only XML entries whose display name exactly matches a name read
    ''' here become grid rows, so if the ODBC read fails every entry is dropped.
    ''' </summary>
    Public Sub Inventory_StockGroup()
        Dim Grouplist As New ArrayList
        processThread.Show("Loading Group Summary Results...Please Wait")
        Try
            Dim odbccon As New Odbc.OdbcConnection
            Dim PLDT As New DataTable
            ' The DSN name must match the process bitness: IntPtr.Size is 4 in a 32-bit process
            ' and 8 in a 64-bit one, and each has its own registered DSN name.
            Dim gruq As String = "Select $Name from StockGroup"
            Try
                If System.IntPtr.Size = 4 Then
                    odbccon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf System.IntPtr.Size = 8 Then
                    odbccon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            ' The Finally closes the connection even when Fill throws; that exception then goes to
            ' the outer empty Catch, leaving Grouplist empty.
            Try
                odbccon.Open()
                Dim doo As New OdbcDataAdapter(gruq, odbccon)
                doo.Fill(PLDT)
            Finally
                odbccon.Close()
            End Try
            ' Only the first column of each row is kept, so Grouplist holds the group names as
            ' returned by the driver, duplicates included.
            Grouplist.Clear()
            For Each dr As DataRow In PLDT.Rows
                Grouplist.Add(dr(0))
            Next
        Catch ex As Exception

        End Try

        Try
            RequestXML = Nothing
            Dim result As String = Nothing
            Try
                'Collecting Group Summary First
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Stock Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "YES" & Chr(34) & "><ADD>SET: IsItemWise:" & Chr(34) & "NO" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                result = Nothing
                result = Response_TallyRequest()
                Try
                    ' Every "?" character is removed from the reply; if the reply is Nothing,
                    ' Replace throws and the empty Catch keeps result as Nothing, which the check
                    ' further down handles.
                    result = result.Replace("?", "")
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Screen updating is switched back on before the message box, so Excel redraws
                ' even though the method exits here.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic, comparing a String to Nothing with = also matches an empty string,
            ' so both a missing and an empty reply end the method here without creating a sheet.
            If result = Nothing Then
                EndProgressBar()
                Exit Sub
            Else
                Try
                    Dim input As String = result
                    ' Strips encoded line breaks and quote entities before parsing. For example,
                    ' "Raw&#13;&#10;Mat" becomes "RawMat", and any quote inside a name is dropped
                    ' too.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim options As RegexOptions = RegexOptions.Compiled
                    Dim regex__1 As New Regex(pattern, options)
                    Dim output As String = regex__1.Replace(input, "")
                    result = output
                Catch ex As Exception

                End Try

                Try
                    ' Character code 5 is turned into a space after the entity stripping above and
                    ' before the XML is loaded.
                    result = result.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim xmldoc As New XmlDocument
                    ' When the text cannot be parsed directly, it is passed to GetNewXMLFile and
                    ' the file test_Db.XML under pfFolderPath is loaded instead; that same file is
                    ' deleted near the end of the method.
                    Try
                        xmldoc.Load(New StringReader(result))
                    Catch ex As Exception
                        GetNewXMLFile(result)
                        xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim xmlnodelist As XmlNodeList
                    ' Names (DSPACCNAME) and closing figures (DSPSTKINFO/DSPSTKCL) are sibling
                    ' lists under ENVELOPE, not nested pairs, so they are matched by position.
                    xmlnodelist = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim ld As String = ""
                    Dim led As String = ""
                    For Each xn As XmlNode In xmlnodelist
                        Dim m_count As Integer = 0
                        Dim invemnu As XmlNodeList
                        ' m_count is the position of the current name; it counts every name,
                        ' including those not in Grouplist, so positions stay aligned with the
                        ' figures list.
                        invemnu = xn.SelectNodes("DSPACCNAME")
                        For Each xn1 As XmlNode In invemnu
                            led = ""
                            Try
                                led = xn1.SelectSingleNode("DSPDISPNAME").InnerText
                            Catch ex As Exception

                            End Try

                            ' q_count walks the whole figures list for each name, and only the
                            ' entry whose position equals m_count is used. For names [A, B] and
                            ' figures [c0, c1], A takes c0 and B takes c1; any figure beyond the
                            ' last name is never read.
                            Dim q_count As Integer = 0
                            Try
                                Dim cls As XmlNodeList
                                cls = xn.SelectNodes("DSPSTKINFO/DSPSTKCL")
                                For Each xn2 As XmlNode In cls
                                    ' The If branch is empty on purpose: only the Else branch,
                                    ' reached when the positions are equal, does any work.
                                    If m_count <> q_count Then
                                    Else
                                        Dim cq As String = Nothing
                                        Dim cr As String = Nothing
                                        Dim ca As String = Nothing
                                        Try
                                            cq = xn2.SelectSingleNode("DSPCLQTY").InnerText

                                        Catch ex As Exception

                                        End Try

                                        Try
                                            cr = xn2.SelectSingleNode("DSPCLRATE").InnerText

                                        Catch ex As Exception

                                        End Try

                                        Try
                                            ca = xn2.SelectSingleNode("DSPCLAMTA").InnerText

                                        Catch ex As Exception

                                        End Try
                                        GFName = "GroupSummary"
                                        Try
                                            ' The match is exact and case-sensitive. When a
                                            ' quantity, rate or amount node is missing its
                                            ' variable stays Nothing; a missing quantity makes
                                            ' cq.Contains throw after the name is written, so that
                                            ' row keeps an empty amount cell.
                                            If Grouplist.Contains(led) = True Then
                                                DGV_Display1.Rows.Add()
                                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(0).Value = led
                                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(1).Value = cq
                                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(2).Value = cr
                                                ' The sign of the amount follows the quantity. If cq
                                                ' is "-5" and ca is "1200", the cell holds "-1200".
                                                ' If cq is "5" and ca is "-1200", the cell holds
                                                ' "1200".
                                                If cq.Contains("-") = True Then
                                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(3).Value = "-" & ca
                                                Else
                                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(3).Value = ca.Replace("-", "")
                                                End If

                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    q_count += 1

                                Next
                            Catch ex As Exception

                            End Try

                            m_count += 1

                        Next

                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(GFName & ":" & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End Try
            End If
            ' GFName is set again here because the loop above only sets it when at least one
            ' figure entry is reached, and the sheet name and error messages below read it.
            GFName = "GroupSummary"
            Try
                ' Activity-log fields and TCAAT_AddTo_Table(1) are only filled on a normal run.
                ' When TCAAT_Rerun_Status is "Yes", this step is skipped, and a failure in any of
                ' the workbook or sheet lookups just leaves that field unchanged.
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ALgReActualFuncName = "GroupSummary"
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

                    ALgReintFld = "Master Info"
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try
            Dim ws As Object
            If DGV_Display1.RowCount = 0 Then
                Dim bt As String
                ' Add with only the After argument inserts the new sheet right after the current
                ' active sheet and makes it active, so the ActiveSheet calls below address the new
                ' sheet.
                ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                bt = GFName
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & bt
                Catch ex As Exception

                End Try
                ws.Select()
                DirectCast(Globals.ThisAddIn.Application, Excel.Application).Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else
                Dim bt As String
                ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                bt = GFName
                ' If renaming fails, for example because a sheet with that name already exists,
                ' the empty Catch keeps Excel's default sheet name.
                Try
                    Dim SheetName As String
                    SheetName = ListOfSheetNames(bt)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & SheetName
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 receives the grid's header texts, and row 2 downward receives the data
                ' pasted below.
                For mas As Integer = 0 To DGV_Display1.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (mas + 1)) = DGV_Display1.Columns(mas).HeaderText.ToString
                Next

                Dim xRange1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim saveRange As Object = System.Reflection.Missing.Value
                Dim sRange As Object = xRange1.Range("A1", saveRange)
                Dim entirerow As Object = sRange.EntireRow
                entirerow.Font.Bold = True
                ' Headers are left out of the clipboard copy because row 1 already holds them.
                ' SelectAll is needed because GetClipboardContent copies only the selected cells.
                DGV_Display1.ClipboardCopyMode = Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display1.SelectAll()
                Dim dataObj__ As DataObject = DGV_Display1.GetClipboardContent()
                Dim cbText As String = TryCast(dataObj__.GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(cbText, TextDataFormat.UnicodeText)
                With xRange1
                    ' The target runs from A2 to the last grid column at row RowCount + 1. For
                    ' example, with 4 columns and 10 rows the range is A2:D11, which matches the
                    ' copied block.
                    .Range("A2:" & ConvertToLetter(DGV_Display1.ColumnCount) & DGV_Display1.RowCount + 1, saveRange).Select()
                    .Paste()
                End With
                Clipboard.Clear()
                releaseObject1(xRange1)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
                ' long names stay readable without one very wide column.
                For univ As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, univ + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, univ + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, univ + 1).select()

                Next
            End If
            ' Columns are deleted from H down to E so that each deletion leaves the letters of the
            ' ones still to be deleted unchanged. Deleting E first would shift F into E, and the
            ' later deletes would remove the wrong columns.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Delete
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
            Catch ex As Exception

            End Try


            ' After the deletions, columns C and D hold the grid's third and fourth cells (rate
            ' and amount), which get the Comma number style.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Column A, which holds the names, is left-aligned and columns B to F are
            ' right-aligned; the header row is then reset to left alignment in the next block,
            ' overriding the centering applied earlier.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                DirectCast(Globals.ThisAddIn.Application, Excel.Application).Range("A1").Select()
                ' AutoFilter on A1 covers the contiguous block around that cell, which is the
                ' header row and the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try

                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            FreezeHeaderRow()
            Try
                ' An empty row 2 across the first five columns means the sheet has no data. The
                ' whole grid (A1:XFD1048576) is cleared and a single message is written. The
                ' empty-grid branch above also ends up here, and its "No Record Found" text is
                ' replaced by "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If

            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Try
                ' The fallback XML file is removed whether or not it was used in this run; a
                ' failed delete is ignored.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
            ' Closing the form is the last step of a run that reaches this point; the early Exit
            ' Sub paths leave the form open.
            Me.Close()
        Catch ex As Exception
            ' Display alerts are switched back on so later Excel prompts are shown. EndProgressBar
            ' runs both before and after the message box.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(GFName & ":" & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub
End Class
