' Pulls a table-wise tax summary from an external export service, flattens it into the Dgv_GSTR3B
' grid, and publishes the grid as a new, formatted Excel worksheet from inside the add-in. The
' response text is cleaned of characters that would stop XML parsing. Each repeating value element
' under the envelope root is collected into its own list, and the lists are joined by position
' into grid rows. The grid then reaches the sheet through a clipboard paste below a header row
' built from the grid's column captions. GlobalVariable1 carries the request text, the sheet-name
' key and the progress bar between these steps.
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports WINCER_PF
Imports WINCER_GRD.DataGridViewCheckBoxHeaderCell
Imports System.Reflection
Imports System.Xml

Imports System.Management
Imports System.ServiceProcess
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no parameters: inputs come from GlobalVariable1 and the running Excel application, and
    ''' the results are the refilled grid plus a new worksheet that is left active.
    ''' </summary>
    Public Sub GSTR3B_SummaryInReturnFormat()
        Try
            ' The grid is unbound first because Rows.Clear throws on a data-bound DataGridView.
            ' Each step has its own empty Catch, so a failure in one still lets the other run.
            Dgv_GSTR3B.DataSource = Nothing
        Catch ex As Exception

        End Try
        Try
            Dgv_GSTR3B.Rows.Clear()
        Catch ex As Exception

        End Try

        ' Screen updating and alerts are suspended so the sheet insert, paste and formatting below
        ' run without redraws or confirmation prompts. The error branches further down turn screen
        ' updating back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ' From this point, every exit path below calls GlobalVariable1.EndProgressBar before
            ' leaving.
            processThread.Show("Extracting GSTR-3B Summary in Return format...Please Wait")
            Dim Response As String = Nothing

            GlobalVariable1.RequestXML = Nothing
            Try
                ' The request text is placed in the shared GlobalVariable1.RequestXML field just
                ' before Response_TallyRequest is called with no arguments. The envelope asks for
                ' the named report as XML and modifies it with two SET lines: one turns
                ' ExplodeFlag off and one turns a table-wise view on.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTR3B Trgl</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GSTR3B Trgl"" ISMODIFY=""Yes""><ADD> SET  : ExplodeFlag : ""No"" </ADD><ADD> SET : vIsGSTTableWiseView : ""Yes"" </ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                Response = Nothing
                Response = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Every question mark is dropped from the response. A Nothing response makes
                    ' Replace throw, which is swallowed, so the Nothing check further down still
                    ' sees it.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only a failure of the request call itself reaches here, because both clean-up
                ' steps swallow their own errors.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic, a string compared with Nothing using = is also equal to an empty
            ' string, so an empty response ends the method here just as a missing one does.
            If Response = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            'GSTR3B_Summary_Return

            Try

                Dim input As String = Response
                ' Encoded CR/LF pairs, lone LF or CR entities, and &quot; are removed before
                ' parsing. Text values therefore lose their line breaks and quote characters.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"

                Dim r As New Regex(pattern, RegexOptions.Compiled)
                Dim replacement As String = ""

                ' Removal works on the encoded entity text, before parsing. Any Regex failure is
                ' swallowed and leaves Response as it was.
                Dim result As String = r.Replace(input, replacement)
                Response = result

            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so leaving it in
                ' would make the in-memory load below throw. It becomes a space instead.
                Response = Response.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try


            Try

                Dim doc11 As New XmlDocument()
                ' The cleaned string is parsed in memory first. If that fails, the response is
                ' passed to GetNewXMLFile and the document is read from a fixed file under
                ' pfFolderPath instead. A second failure falls to the Catch that shows the message
                ' and exits, and the same file is deleted near the end of the method.
                Try
                    doc11.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    doc11.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path matches the document root only when it is named ENVELOPE, so
                ' the loop body runs once or not at all; in the latter case the grid stays empty.
                ' Every value kind is read as a direct child of that root, in document order.
                Dim doc_filt11 As XmlNodeList = doc11.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node1 As XmlNode In doc_filt11
                    Dim GTN_Branch As XmlNodeList
                    GTN_Branch = node1.SelectNodes("GSTTABLENUMBER")
                    Dim GTN_BranchString As String = Nothing
                    Dim GTN_BranchArray As New ArrayList()
                    ' Each of the eight blocks below gathers one child element kind into its own
                    ' ArrayList, in document order. The lists are later read by the same index, so
                    ' the k-th entries of all eight are taken to belong to the same report line.
                    For Each GTN_BranchNode As XmlNode In GTN_Branch
                        Try
                            GTN_BranchString = GTN_BranchNode.InnerText
                            GTN_BranchArray.Add(GTN_BranchString)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GstVchPrti As XmlNodeList
                    GstVchPrti = node1.SelectNodes("GSTVCHPARTICULARS")
                    Dim GstVchPrti_String As String = Nothing
                    Dim GstVchPrti_Array As New ArrayList()
                    For Each GstVchPrti_Node As XmlNode In GstVchPrti
                        Try
                            GstVchPrti_String = GstVchPrti_Node.InnerText
                            GstVchPrti_Array.Add(GstVchPrti_String)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GSTVCHASSESSABLEVALUE As XmlNodeList
                    GSTVCHASSESSABLEVALUE = node1.SelectNodes("GSTVCHASSESSABLEVALUE")
                    Dim GSTVCHASSESSABLEVALUE_String As String = Nothing
                    Dim GSTVCHASSESSABLEVALUE_Array As New ArrayList()
                    For Each GSTVCHASSESSABLEVALUE_Node As XmlNode In GSTVCHASSESSABLEVALUE
                        Try
                            GSTVCHASSESSABLEVALUE_String = GSTVCHASSESSABLEVALUE_Node.InnerText
                            Try
                                ' Every hyphen is removed from the amount text, so signs are lost
                                ' and values appear as magnitudes: "-1500.00" becomes "1500.00".
                                ' All six amount lists are treated this way, while table numbers
                                ' and particulars keep their text unchanged.
                                GSTVCHASSESSABLEVALUE_String = GSTVCHASSESSABLEVALUE_String.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GSTVCHASSESSABLEVALUE_Array.Add(GSTVCHASSESSABLEVALUE_String)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GstVchIgstAmt As XmlNodeList
                    GstVchIgstAmt = node1.SelectNodes("GSTVCHIGSTAMOUNT")
                    Dim GstVchIgstAmt_String As String = Nothing
                    Dim GstVchIgstAmt_Array As New ArrayList()
                    For Each GstVchIgstAmt_Node As XmlNode In GstVchIgstAmt
                        Try
                            GstVchIgstAmt_String = GstVchIgstAmt_Node.InnerText
                            Try
                                GstVchIgstAmt_String = GstVchIgstAmt_String.Replace("-", "")

                            Catch ex As Exception

                            End Try
                            GstVchIgstAmt_Array.Add(GstVchIgstAmt_String)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GSTVCHCGSTAMOUNT As XmlNodeList
                    GSTVCHCGSTAMOUNT = node1.SelectNodes("GSTVCHCGSTAMOUNT")
                    Dim GSTVCHCGSTAMOUNT_String As String = Nothing
                    Dim GSTVCHCGSTAMOUNT_Array As New ArrayList()
                    For Each GSTVCHCGSTAMOUNT_Node As XmlNode In GSTVCHCGSTAMOUNT
                        Try
                            GSTVCHCGSTAMOUNT_String = GSTVCHCGSTAMOUNT_Node.InnerText
                            Try
                                GSTVCHCGSTAMOUNT_String = GSTVCHCGSTAMOUNT_String.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GSTVCHCGSTAMOUNT_Array.Add(GSTVCHCGSTAMOUNT_String)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GSTVCHSGSTAMOUNT As XmlNodeList
                    GSTVCHSGSTAMOUNT = node1.SelectNodes("GSTVCHSGSTAMOUNT")
                    Dim GSTVCHSGSTAMOUNT_String As String = Nothing
                    Dim GSTVCHSGSTAMOUNT_Array As New ArrayList()
                    For Each GSTVCHSGSTAMOUNT_Node As XmlNode In GSTVCHSGSTAMOUNT
                        Try
                            GSTVCHSGSTAMOUNT_String = GSTVCHSGSTAMOUNT_Node.InnerText
                            Try
                                GSTVCHSGSTAMOUNT_String = GSTVCHSGSTAMOUNT_String.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GSTVCHSGSTAMOUNT_Array.Add(GSTVCHSGSTAMOUNT_String)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GSTVCHADDCESSAMOUNT As XmlNodeList
                    GSTVCHADDCESSAMOUNT = node1.SelectNodes("GSTVCHADDCESSAMOUNT")
                    Dim GSTVCHADDCESSAMOUNT_String As String = Nothing
                    Dim GSTVCHADDCESSAMOUNT_Array As New ArrayList()
                    For Each GSTVCHADDCESSAMOUNT_Node As XmlNode In GSTVCHADDCESSAMOUNT
                        Try
                            GSTVCHADDCESSAMOUNT_String = GSTVCHADDCESSAMOUNT_Node.InnerText
                            Try
                                GSTVCHADDCESSAMOUNT_String = GSTVCHADDCESSAMOUNT_String.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GSTVCHADDCESSAMOUNT_Array.Add(GSTVCHADDCESSAMOUNT_String)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GSTVCHTOTALTAXAMOUNT As XmlNodeList
                    GSTVCHTOTALTAXAMOUNT = node1.SelectNodes("GSTVCHTOTALTAXAMOUNT")
                    Dim GSTVCHTOTALTAXAMOUNT_String As String = Nothing
                    Dim GSTVCHTOTALTAXAMOUNT_Array As New ArrayList()
                    For Each GSTVCHTOTALTAXAMOUNT_Node As XmlNode In GSTVCHTOTALTAXAMOUNT
                        Try
                            GSTVCHTOTALTAXAMOUNT_String = GSTVCHTOTALTAXAMOUNT_Node.InnerText
                            Try
                                GSTVCHTOTALTAXAMOUNT_String = GSTVCHTOTALTAXAMOUNT_String.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GSTVCHTOTALTAXAMOUNT_Array.Add(GSTVCHTOTALTAXAMOUNT_String)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The particulars list sets the row count, giving one grid row per
                    ' GSTVCHPARTICULARS element. If another list is shorter, indexing past its end
                    ' throws ArgumentOutOfRangeException; the cell's Try swallows it and leaves
                    ' that cell empty. Extra entries in longer lists are ignored.
                    For i = 0 To GstVchPrti.Count - 1

                        Dgv_GSTR3B.Rows.Add()
                        Try
                            ' Grid positions 0 to 7 receive, in order: table number, particulars,
                            ' assessable value, then the IGST, CGST, SGST, cess and total tax
                            ' amounts.
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(0).Value = GTN_BranchArray(i)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(1).Value = GstVchPrti_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(2).Value = GSTVCHASSESSABLEVALUE_Array(i)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(3).Value = GstVchIgstAmt_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(4).Value = GSTVCHCGSTAMOUNT_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(5).Value = GSTVCHSGSTAMOUNT_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(6).Value = GSTVCHADDCESSAMOUNT_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(7).Value = GSTVCHTOTALTAXAMOUNT_Array(i)
                        Catch ex As Exception

                        End Try
                    Next

                Next

                ' This key names the output sheet below, directly in the empty case and through
                ' ListOfSheetNames otherwise.
                GlobalVariable1.GFName = "GSTR3B_Summary_Return"

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim str_hold_SheetName As String = Nothing

            If (Dgv_GSTR3B.RowCount = 0) Then

                ' An empty grid still gets a sheet, so the user sees a result either way.
                ' Worksheets.Add is given only its After argument, which places the new sheet
                ' right after the active one. The new sheet becomes active, and the ActiveSheet
                ' calls that follow rely on that.
                Dim activeSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ActiveSheetName = GlobalVariable1.GFName

                Try
                    ' A rename can fail, for example when a sheet with that name already exists.
                    ' The failure is ignored and the sheet keeps the name Excel gave it.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ActiveSheetName
                Catch ex As Exception
                End Try

                activeSheet.Select()

                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Else

                Dim activeSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ActiveSheetName = GlobalVariable1.GFName

                Dim ActiveSheetName1 As String
                ' In the data case, the sheet name comes from the ListOfSheetNames lookup on the
                ' key. If setting it fails, the lookup is repeated and the current millisecond (0
                ' to 999) is appended to tell the sheets apart; a run at millisecond 417 adds
                ' "417" to the name. That retry has no Try of its own, so a second failure goes to
                ' the outer Catch.
                Try

                    ActiveSheetName1 = GlobalVariable1.ListOfSheetNames(ActiveSheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ActiveSheetName1
                Catch ex As Exception

                    Dim ActiveSheetName2 = GlobalVariable1.ListOfSheetNames(ActiveSheetName)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ActiveSheetName2 & Now.Millisecond

                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 gets one caption per grid column, in the grid's column index order, so the
                ' sheet's header follows the grid's columns rather than the XML.
                For i = 0 To Dgv_GSTR3B.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_GSTR3B.Columns(i).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The data rows arrive in one paste instead of cell by cell. The whole grid
                    ' selection is copied as tab-separated Unicode text without headers and placed
                    ' on the system clipboard. This replaces whatever the user had there, and the
                    ' clipboard is cleared after the paste.
                    Dgv_GSTR3B.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_GSTR3B.SelectAll()
                    Dim b As String = TryCast(Dgv_GSTR3B.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Windows.Forms.Clipboard.SetText(b, TextDataFormat.UnicodeText)

                    ' The target starts at A2, below the header, and spans ColumnCount columns and
                    ' RowCount rows. With 8 columns and 12 rows, ConvertToLetter gives H and the
                    ' range is A2:H13.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_GSTR3B.ColumnCount) & Dgv_GSTR3B.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With

                ' releaseObject1 receives the local sheet reference. All later formatting reaches
                ' the sheet through ActiveSheet again rather than through this variable.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' text grows in height instead of width. Each column is selected in turn because
                ' the width is read through Selection.
                For heading_loop = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, heading_loop + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, heading_loop + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, heading_loop + 1).select()
                Next
            End If

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' The alignment and style steps from here on run for both the empty and the filled
            ' sheet. Column A is right-aligned, which overrides the left alignment set above for
            ' the used range.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Columns C to J are right-aligned and then given the built-in Comma cell style,
                ' which shows numeric cells with thousands separators.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:J2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Row 1 is centred again because the column-wide alignments above also reached the
                ' header cells in those columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:J").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            GlobalVariable1.EndProgressBar()
            Try
                ' The fixed-path file read by the parse fallback is deleted if present, whether or
                ' not this run used it.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter from A1 adds filter buttons to the header row of the contiguous block
                ' around that cell.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' A final emptiness check: if the first five cells of row 2 are all blank, every
                ' cell on the sheet is cleared (A1:XFD1048576 covers the full grid of a current
                ' workbook) and A1 gets a message. This also rewrites the empty-case sheet's text,
                ' and it clears a filled sheet whose first data row has blanks in its first five
                ' cells. And evaluates all five comparisons, and any exception is swallowed.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And
                        (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And
                        (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any error not handled earlier lands here. That includes the unprotected second
            ' rename and the Excel calls outside their own Try blocks. The progress bar is ended,
            ' the message is shown, and screen updating and alerts are both turned back on.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try

    End Sub

End Class
