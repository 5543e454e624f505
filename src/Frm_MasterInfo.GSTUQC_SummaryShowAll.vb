' Fetches the GST UQC setup report, with all entries shown, from an external export service. It
' reshapes the reply's XML into three columns of a form grid and then copies that grid onto a new
' Excel worksheet. Control runs in one pass: clear the grid, send the request held in
' GlobalVariable1.RequestXML through Response_TallyRequest, clean the reply and rename its tags,
' parse it into the grid, then paste the grid into a sheet through the clipboard and format it.
' Dgv_GSTUQC is the hand-off between parsing and sheet output, and GlobalVariable1.GFName carries
' the sheet base name. Most steps swallow their own errors so one bad value or formatting call
' does not stop the export.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Data
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Net.WebRequestMethods
Imports System.Text.RegularExpressions
Imports WINCER_PF
Imports System.Xml
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports Microsoft.Win32

Imports System.Management
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole fetch, parse and export sequence and normally leaves the new sheet active
    ''' with A1 selected. The outer Try catches anything not handled below, shows its message and
    ''' turns screen updating and alerts back on.
    ''' </summary>
    Public Sub GSTUQC_SummaryShowAll()
        Try
            ' The binding is dropped first because Rows.Clear throws on a data-bound DataGridView.
            ' Each call has its own Try so either state of the grid is accepted.
            Me.Dgv_GSTUQC.DataSource = Nothing
        Catch ex As Exception
        End Try
        Try
            Me.Dgv_GSTUQC.Rows.Clear()
        Catch ex1 As Exception
        End Try
        ' Screen updating and alert dialogs are turned off so the sheet creation, renaming and
        ' many Select calls below run without redraws or prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Every exit path below calls GlobalVariable1.EndProgressBar to close this display.
            WINCER_PF.processThread.Show("Extracting GST UQC, Summary and Show all...Please Wait")
            Dim xmlresponse As String
            xmlresponse = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' Asks for the GST UQC Setup report as XML data and modifies it inline so
                ' ExplodeFlag is No and SVShowAll is Yes. It is set before Response_TallyRequest,
                ' which takes no arguments.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST UQC Setup</ID></HEADER>" & _
                "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" & _
                "<TDL><TDLMESSAGE><REPORT NAME=""GST UQC Setup"" ISMODIFY=""Yes"">" & _
                "<ADD> SET  : ExplodeFlag : ""No"" </ADD>" & _
                "<ADD> SET : SVShowAll : ""Yes"" </ADD>" & _
                "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                xmlresponse = Nothing
                ' A failure here, outside the per-step Try blocks below, goes to the ex1 handler,
                ' which reports a connection error and returns.
                xmlresponse = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Drops every '?' anywhere in the reply, in markup and values alike. If the
                    ' reply is Nothing the exception is swallowed and the Nothing check further
                    ' down ends the method.
                    xmlresponse = xmlresponse.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    Dim sourcestring As String = xmlresponse
                    ' These six replacements rename the report's opening and closing tags to the
                    ' names the parser reads: GSTUQCSTOCKNAME becomes GSTUQCSETUPSYMBOL, BASEUNITS
                    ' becomes GSTUQCSETUPFORMALNAME and GSTUQCSTKALTUNIT becomes GSTREPUOM. None
                    ' of the patterns holds a regex metacharacter, so each acts as a literal
                    ' replace. Both tags of a pair must change together or the XML no longer
                    ' parses.
                    Dim re As Regex = New Regex("<GSTUQCSTOCKNAME>", RegexOptions.Compiled)
                    Dim matchReplace As String = re.Replace(sourcestring, "<GSTUQCSETUPSYMBOL>")
                    xmlresponse = matchReplace
                Catch ex As Exception

                End Try
                Try
                    Dim sourcestring As String = xmlresponse
                    Dim re As Regex = New Regex("</GSTUQCSTOCKNAME>", RegexOptions.Compiled)
                    Dim matchReplace As String = re.Replace(sourcestring, "</GSTUQCSETUPSYMBOL>")
                    xmlresponse = matchReplace
                Catch ex As Exception

                End Try
                Try
                    Dim sourcestring As String = xmlresponse
                    Dim re As Regex = New Regex("<BASEUNITS>", RegexOptions.Compiled)
                    Dim matchReplace As String = re.Replace(sourcestring, "<GSTUQCSETUPFORMALNAME>")
                    xmlresponse = matchReplace
                Catch ex As Exception

                End Try
                Try
                    Dim sourcestring As String = xmlresponse
                    Dim re As Regex = New Regex("</BASEUNITS>", RegexOptions.Compiled)
                    Dim matchReplace As String = re.Replace(sourcestring, "</GSTUQCSETUPFORMALNAME>")
                    xmlresponse = matchReplace
                Catch ex As Exception

                End Try
                Try
                    Dim sourcestring As String = xmlresponse
                    Dim re As Regex = New Regex("<GSTUQCSTKALTUNIT>", RegexOptions.Compiled)
                    Dim matchReplace As String = re.Replace(sourcestring, "<GSTREPUOM>")
                    xmlresponse = matchReplace
                Catch ex As Exception

                End Try
                Try
                    Dim sourcestring As String = xmlresponse
                    Dim re As Regex = New Regex("</GSTUQCSTKALTUNIT>", RegexOptions.Compiled)
                    Dim matchReplace As String = re.Replace(sourcestring, "</GSTREPUOM>")
                    xmlresponse = matchReplace
                Catch ex As Exception

                End Try
            Catch ex1 As Exception
                ' Screen updating is restored before the message, and the grid stays empty.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex1.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB a String compared with Nothing is also equal when it is empty, so a null or
            ' empty reply ends here and no sheet is created.
            If xmlresponse = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim sourcestring As String = xmlresponse
                ' Removes encoded line breaks and &quot; so the values land in single-line cells
                ' with no double quotes.
                Dim re As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim matchReplace As String = re.Replace(sourcestring, "")
                xmlresponse = matchReplace
            Catch ex As Exception

            End Try
            Try
                ' ChrW(5) is a control character that XML 1.0 does not allow, so XmlDocument.Load
                ' would reject the text. It becomes a space instead.
                xmlresponse = xmlresponse.Replace(Microsoft.VisualBasic.ChrW(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim xmlDoc As XmlDocument = New XmlDocument()
                Dim XmlRPG As XmlNodeList
                Dim xmlnode As XmlNode
                Try
                    ' Parses the cleaned string directly. If that throws, GetNewXMLFile is given
                    ' the text and the document is loaded from test_Db.XML under pfFolderPath, the
                    ' same path deleted near the end of the method.
                    xmlDoc.Load(New System.IO.StringReader(xmlresponse))
                Catch ex As System.Exception
                    GetNewXMLFile(xmlresponse)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try
                ' The absolute /ENVELOPE path matches only the root element. So this loop runs
                ' once when the root is ENVELOPE and not at all otherwise, which leaves the grid
                ' empty.
                XmlRPG = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each xmlnode In XmlRPG
                    Dim xml_q As XmlNodeList
                    ' Relative names select only direct children of ENVELOPE, in document order,
                    ' so the renamed tags are found only when they sit directly under the root.
                    xml_q = xmlnode.SelectNodes("GSTUQCSETUPSYMBOL")
                    Dim getvalue As String
                    getvalue = Nothing
                    Dim rpgArray As New ArrayList
                    Dim rpg_xmlnode As XmlNode
                    For Each rpg_xmlnode In xml_q
                        Try
                            ' Rows are matched purely by position: the i-th symbol, formal name
                            ' and reporting unit go into the same grid row.
                            getvalue = rpg_xmlnode.InnerText
                            rpgArray.Add(getvalue)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xml_qnty As XmlNodeList
                    xml_qnty = xmlnode.SelectNodes("GSTUQCSETUPFORMALNAME")
                    Dim getvalue_qnty As String
                    getvalue_qnty = Nothing
                    Dim rpgArray_qnty As New ArrayList
                    Dim rpg_xmlnode_qnty As XmlNode
                    For Each rpg_xmlnode_qnty In xml_qnty
                        Try
                            getvalue_qnty = rpg_xmlnode_qnty.InnerText
                            rpgArray_qnty.Add(getvalue_qnty)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim xml_qnty1 As XmlNodeList
                    xml_qnty1 = xmlnode.SelectNodes("GSTREPUOM")
                    Dim getvalue_qnty1 As String
                    getvalue_qnty1 = Nothing
                    Dim rpgArray_qnty1 As New ArrayList
                    Dim rpg_xmlnode_qnty1 As XmlNode
                    For Each rpg_xmlnode_qnty1 In xml_qnty1
                        Try
                            getvalue_qnty1 = rpg_xmlnode_qnty1.InnerText
                            rpgArray_qnty1.Add(getvalue_qnty1)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The row count comes from the GSTUQCSETUPFORMALNAME nodes. If another list is
                    ' shorter, indexing it throws ArgumentOutOfRangeException, which is swallowed
                    ' and leaves that cell blank. For example, 5 formal names and 4 symbols give 5
                    ' rows, with the last symbol cell empty.
                    For i As Integer = 0 To xml_qnty.Count - 1
                        Me.Dgv_GSTUQC.Rows.Add()
                        Try
                            Me.Dgv_GSTUQC.Rows(Me.Dgv_GSTUQC.RowCount - 1).Cells(0).Value = rpgArray(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Me.Dgv_GSTUQC.Rows(Me.Dgv_GSTUQC.RowCount - 1).Cells(1).Value = rpgArray_qnty(i)
                        Catch ex As Exception

                        End Try

                        Try
                            Me.Dgv_GSTUQC.Rows(Me.Dgv_GSTUQC.RowCount - 1).Cells(2).Value = rpgArray_qnty1(i)
                        Catch ex As Exception

                        End Try

                    Next
                Next
                ' GFName is set only after parsing succeeds and supplies the base of the sheet
                ' name below.
                GlobalVariable1.GFName = "GSTUQC_Summary_All"
            Catch exx As System.Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(exx.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim fname As String
            fname = Nothing
            ' An empty grid still gets its own sheet, placed right after the active one, with a
            ' bold message in A1.
            If Me.Dgv_GSTUQC.RowCount = 0 Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                fname = GlobalVariable1.GFName
                Try
                    ' Setting Name throws if the name is taken or invalid. The fallback appends
                    ' the current millisecond (0 to 999) and passes the result through
                    ' ListOfSheetNames, e.g. Mst_GSTUQC_Summary_All347.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & fname
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_" & fname & Now.Millisecond)
                End Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                fname = GlobalVariable1.GFName
                Try
                    ' In this branch the base name goes through ListOfSheetNames before the prefix
                    ' is added. The retry appends the millisecond after that call, so the two
                    ' branches build names in different orders.
                    Dim updatedString As String = GlobalVariable1.ListOfSheetNames(fname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & updatedString
                Catch ex As Exception
                    Dim updatedString As String = GlobalVariable1.ListOfSheetNames(fname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & updatedString & Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                For z As Integer = 0 To Me.Dgv_GSTUQC.Columns.Count - 1
                    ' Headers are written cell by cell from the grid's column headers, because the
                    ' clipboard copy below leaves them out.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, z + 1) = Me.Dgv_GSTUQC.Columns.Item(z).HeaderText.ToString
                Next
                Dim ole As Object
                ole = Globals.ThisAddIn.Application.ActiveSheet
                Dim oSheet1 As Object
                oSheet1 = ole
                oSheet1.Range("A1").EntireRow.font.bold = True
                ' Copying without header text after SelectAll produces tab-separated rows, which
                ' Excel splits into cells on paste. This moves every row in one call instead of
                ' cell by cell. The system clipboard is overwritten and then cleared.
                Me.Dgv_GSTUQC.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.Dgv_GSTUQC.SelectAll()
                Dim dataStr_Output As String
                dataStr_Output = TryCast(Me.Dgv_GSTUQC.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataStr_Output, TextDataFormat.UnicodeText)
                ' The target starts at A2, below the headers, and ends on row RowCount + 1, in the
                ' column that ConvertToLetter returns for the column count. With 10 grid rows it
                ' ends on row 11.
                oSheet1.Range("A2:" & GlobalVariable1.ConvertToLetter(Me.Dgv_GSTUQC.ColumnCount) & Me.Dgv_GSTUQC.RowCount + 1).Select()
                oSheet1.Paste()
                Clipboard.Clear()
                oSheet1 = Nothing
                releaseObject1(ole)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes the rows above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' After autofit, any column in UsedRange wider than 80 is capped at 80 and set to
                ' wrap, so long values grow downward instead of stretching the sheet.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    Else
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            ' Reached on both the empty and the filled path once the sheet exists.
            GlobalVariable1.EndProgressBar()
            Try
                ' Removes the fallback XML file if one exists. A failure to delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch exx As System.Exception
                Exit Try
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter for the region around A1, which gives the header row its
                ' filter buttons.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' Both calls run on the finished sheet, and their errors are ignored.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' And, unlike AndAlso, reads all five cells of row 2. When all of them are empty,
                ' the whole sheet (A1:XFD1048576) is cleared and A1 gets "No Records Found". The
                ' empty-grid path writes nothing below row 1 itself, so its earlier "No Record
                ' Found" text is normally replaced here.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Else
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Any unhandled error closes the progress display, shows the message and restores both
            ' Excel settings that were turned off at the start.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub
End Class
