' Fetches the group-wise GST rate setup as XML, reshapes and parses it into the Dgv_GSTRates grid,
' then copies that grid onto a new formatted worksheet in the active Excel workbook. The request
' is stored in GlobalVariable1.RequestXML and sent through Response_TallyRequest. The response
' text then goes through a fixed chain of regex rewrites so that group entries and item rate
' entries end up under one element name. Each field is read into its own list, the lists are
' joined by index into grid rows, and the grid reaches the sheet through the clipboard below a
' header row. Shared state moves through GlobalVariable1 (RequestXML, GFName, pfFolderPath) and
' Globals.ThisAddIn.Application.
Imports System
Imports System.Runtime
Imports System.Collections
Imports WinCER.CER1
Imports System.IO
Imports System.Diagnostics
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Reflection
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports Application = Microsoft.Office.Interop.Excel.Application
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; its output is the filled Dgv_GSTRates grid plus a
    ''' new worksheet inserted after whichever sheet is active when it runs.
    ''' </summary>
    Public Sub GSTRates_DetailsGroupWise()
        Try
            ' The data source is cleared before Rows.Clear because a DataGridView refuses to clear
            ' rows while it is data-bound; the grid is later filled through Rows.Add, which also
            ' needs it unbound.
            Me.Dgv_GSTRates.DataSource = Nothing
        Catch ex As Exception
        End Try
        Try
            Me.Dgv_GSTRates.Rows.Clear()
        Catch ex As Exception
        End Try

        ' Screen updating and alerts are switched off while sheets are added, renamed and
        ' formatted, so Excel neither redraws after each step nor stops on a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Each Exit Sub below is preceded by GlobalVariable1.EndProgressBar, so this progress
            ' display is closed on those early exits as well as on the normal path.
            WINCER_PF.processThread.Show("Extracting GST Rates, Details in Group-wise...Please Wait")

            Dim StrResponse_m As String

            StrResponse_m = Nothing
            ' RequestXML is shared state: it has to hold this envelope before
            ' Response_TallyRequest is called on the next lines, because that call takes no
            ' argument.
            GlobalVariable1.RequestXML = Nothing

            Try
                ' Asks for the "GST Rate Setup" report exported in XML format; the inline REPORT
                ' block modifies that report with two SET lines, IsGSTRateWise to No and
                ' ExplodeFlag to Yes, before it is exported.
                GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                            "<HEADER>" & _
                    "<VERSION>1</VERSION>" & _
            "<TALLYREQUEST>Export</TALLYREQUEST>" & _
            "<TYPE>Data</TYPE>" & _
                "<ID>GST Rate Setup</ID>" & _
                "</HEADER>" & _
                "<BODY>" & _
                "<DESC>" & _
                "<STATICVARIABLES>" & _
                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                "</STATICVARIABLES>" & _
                    "<TDL>" & _
                    "<TDLMESSAGE>" & _
                   "<REPORT NAME=""GST Rate Setup"" ISMODIFY=""Yes"">" & _
                    "<ADD> SET: IsGSTRateWise :""No""</ADD>" & _
                    "<ADD> SET: ExplodeFlag :""Yes""</ADD>" & _
                "</REPORT>" & _
                "</TDLMESSAGE>" & _
                "</TDL>" & _
                "</DESC>" & _
                "</BODY>" & _
                "</ENVELOPE>"

                StrResponse_m = Nothing

                ' A failure here is caught below, where the progress bar is closed, screen
                ' updating is restored, the message is shown and the method returns without
                ' touching the grid.
                StrResponse_m = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every question mark from the response text; if the response is
                    ' Nothing, the resulting exception is swallowed and the text stays Nothing.
                    StrResponse_m = StrResponse_m.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' The rewrites that follow are ordered. This one inserts an empty
            ' GSTITEMOFGRPRATECOUNT element after each closing group-display tag, so the count
            ' list read later gains one entry per group entry. It has to run before the rename two
            ' steps down, which removes the closing tag it anchors on.
            Try
                Dim input1 As String = StrResponse_m
                Dim pattern As String = "</GSTMASTERSTKGRPDISPLAY>"
                Dim replacement = "</GSTMASTERSTKGRPDISPLAY><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>"
                Dim rgx1 As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx1.Replace(input1, replacement)
                StrResponse_m = result
            Catch ex As Exception
            End Try

            ' Together with the next step, this renames each group-display element to GSTRATENAME.
            ' Example: <GSTMASTERSTKGRPDISPLAY>Grp A</GSTMASTERSTKGRPDISPLAY> becomes
            ' <GSTRATENAME>Grp A</GSTRATENAME><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>.
            Try
                Dim input1 As String = StrResponse_m
                Dim pattern As String = "<GSTMASTERSTKGRPDISPLAY>"
                Dim replacement = "<GSTRATENAME>"
                Dim rgx1 As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx1.Replace(input1, replacement)
                StrResponse_m = result
            Catch ex As Exception
            End Try


            Try
                Dim input1 As String = StrResponse_m
                Dim pattern As String = "</GSTMASTERSTKGRPDISPLAY>"
                Dim replacement = "</GSTRATENAME>"
                Dim rgx1 As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx1.Replace(input1, replacement)
                StrResponse_m = result
            Catch ex As Exception
            End Try


            ' Appends empty placeholders for the seven detail fields after each closing
            ' GSTITEMOFRATECOUNT tag. It runs before the next step, so the GSTITEMOFRATECOUNT
            ' pairs inserted there do not receive these placeholders.
            Try
                Dim input1 As String = StrResponse_m
                Dim pattern As String = "</GSTITEMOFRATECOUNT>"
                Dim replacement = "</GSTITEMOFRATECOUNT><GSTAPPLFROM></GSTAPPLFROM><GSTHSNCODE></GSTHSNCODE><GSTTAXTYPE></GSTTAXTYPE><IGSTRATE></IGSTRATE><CGSTRATE></CGSTRATE><SGSTRATE></SGSTRATE><GSTADDITIONALCESS></GSTADDITIONALCESS>"
                Dim rgx1 As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx1.Replace(input1, replacement)
                StrResponse_m = result
            Catch ex As Exception
            End Try

            ' Mirrors the group-display rewrite for item rate entries: an empty GSTITEMOFRATECOUNT
            ' pair goes after each closing tag, and the next two steps rename the element to
            ' GSTRATENAME. Group and item entries therefore both feed the single name list.
            Try
                Dim input1 As String = StrResponse_m
                Dim pattern As String = "</GSTMASTERITEMSRATE>"
                Dim replacement = "</GSTMASTERITEMSRATE><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>"
                Dim rgx1 As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx1.Replace(input1, replacement)
                StrResponse_m = result
            Catch ex As Exception
            End Try


            Try
                Dim input1 As String = StrResponse_m
                Dim pattern As String = "<GSTMASTERITEMSRATE>"
                Dim replacement = "<GSTRATENAME>"
                Dim rgx1 As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx1.Replace(input1, replacement)
                StrResponse_m = result
            Catch ex As Exception
            End Try


            Try
                Dim input1 As String = StrResponse_m
                Dim pattern As String = "</GSTMASTERITEMSRATE>"
                Dim replacement = "</GSTRATENAME>"
                Dim rgx1 As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx1.Replace(input1, replacement)
                StrResponse_m = result
            Catch ex As Exception
            End Try

            ' In Visual Basic, a string compared with Nothing by = also matches the empty string,
            ' so both a null and an empty response end the run here. A null response survives the
            ' regex steps unchanged because their exceptions are swallowed.
            If StrResponse_m = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = StrResponse_m
                ' Strips encoded line breaks and &quot; entities before parsing. Other entities
                ' are left for the XML parser to decode.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                StrResponse_m = result
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is swapped
                ' for a space before parsing.
                StrResponse_m = StrResponse_m.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim xmldoc As New XmlDocument
                Dim xmlnode As XmlNodeList
                Try
                    ' If parsing the string fails, GetNewXMLFile is called with the same text, and
                    ' the document is then loaded from test_Db.XML under
                    ' pfFolderPath\WINCER\T_CAAT. That file is deleted near the end of a
                    ' successful run.
                    xmldoc.Load(New IO.StringReader(StrResponse_m))

                Catch ex As Exception
                    GetNewXMLFile(StrResponse_m)
                    xmldoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try
                Dim xmlnode_rootnode As XmlNodeList
                ' The path is absolute, so it yields the root only when the document element is
                ' ENVELOPE; any other root gives zero nodes, no rows, and the "No Record Found"
                ' sheet.
                xmlnode_rootnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each node_rootnode As XmlNode In xmlnode_rootnode
                    ' Only direct children of ENVELOPE are matched, in document order. Each field
                    ' below is collected the same way into its own list, so position i in every
                    ' list is meant to describe the i-th GSTRATENAME entry.
                    xmlnode = node_rootnode.SelectNodes("GSTRATENAME")
                    Dim str_GSTRATENAME As String = Nothing
                    Dim arr_GSTRATENAME As New ArrayList
                    For Each node As XmlNode In xmlnode
                        Try
                            str_GSTRATENAME = node.InnerText
                            arr_GSTRATENAME.Add(str_GSTRATENAME)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim str_GSTITEMOFGRP As String = Nothing
                    Dim str_GSTITEMOFGRPCount As String = Nothing
                    Dim arr_GSTITEMOFGRP As New ArrayList
                    Dim arr_GSTITEMOFGRPCount As New ArrayList
                    Try
                        Dim xmlnode1 As XmlNodeList
                        ' This is the element inserted by the first regex rewrite, so it yields
                        ' one value per group entry, empty unless the response carried one; it
                        ' fills grid column 1.
                        xmlnode1 = node_rootnode.SelectNodes("GSTITEMOFGRPRATECOUNT")
                        For Each node1 As XmlNode In xmlnode1
                            Try
                                str_GSTITEMOFGRPCount = node1.InnerText
                                arr_GSTITEMOFGRPCount.Add(str_GSTITEMOFGRPCount)
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try


                    Dim str_GSTAPPLFROM As String = Nothing
                    Dim arr_GSTAPPLFROM As New ArrayList
                    Dim xmlnode3 As XmlNodeList
                    ' The seven detail lists are gathered the same way and fill grid columns 2 to
                    ' 8 in this order: applicable-from, HSN code, tax type, IGST, CGST, SGST and
                    ' additional cess.
                    xmlnode3 = node_rootnode.SelectNodes("GSTAPPLFROM")
                    For Each node3 As XmlNode In xmlnode3
                        Try
                            str_GSTAPPLFROM = node3.InnerText
                            arr_GSTAPPLFROM.Add(str_GSTAPPLFROM)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim str_GSTHSNCODE As String = Nothing
                    Dim arr_GSTHSNCODE As New ArrayList
                    Dim xmlnode4 As XmlNodeList
                    xmlnode4 = node_rootnode.SelectNodes("GSTHSNCODE")
                    For Each node4 As XmlNode In xmlnode4
                        Try
                            str_GSTHSNCODE = node4.InnerText
                            arr_GSTHSNCODE.Add(str_GSTHSNCODE)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim str_GSTTAXTYPE As String = Nothing
                    Dim arr_GSTTAXTYPE As New ArrayList
                    Dim xmlnode5 As XmlNodeList
                    xmlnode5 = node_rootnode.SelectNodes("GSTTAXTYPE")
                    For Each node5 As XmlNode In xmlnode5
                        Try
                            str_GSTTAXTYPE = node5.InnerText
                            arr_GSTTAXTYPE.Add(str_GSTTAXTYPE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim str_IGSTRATE As String = Nothing
                    Dim arr_IGSTRATE As New ArrayList
                    Dim xmlnode6 As XmlNodeList
                    xmlnode6 = node_rootnode.SelectNodes("IGSTRATE")
                    For Each node6 As XmlNode In xmlnode6
                        Try
                            str_IGSTRATE = node6.InnerText
                            arr_IGSTRATE.Add(str_IGSTRATE)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim str_CGSTRATE As String = Nothing
                    Dim arr_CGSTRATE As New ArrayList
                    Dim xmlnode7 As XmlNodeList
                    xmlnode7 = node_rootnode.SelectNodes("CGSTRATE")
                    For Each node7 As XmlNode In xmlnode7
                        Try
                            str_CGSTRATE = node7.InnerText
                            arr_CGSTRATE.Add(str_CGSTRATE)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim str_SGSTRATE As String = Nothing
                    Dim arr_SGSTRATE As New ArrayList
                    Dim xmlnode8 As XmlNodeList
                    xmlnode8 = node_rootnode.SelectNodes("SGSTRATE")
                    For Each node8 As XmlNode In xmlnode8
                        Try
                            str_SGSTRATE = node8.InnerText
                            arr_SGSTRATE.Add(str_SGSTRATE)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim str_GSTADDITIONALCESS As String = Nothing
                    Dim arr_GSTADDITIONALCESS As New ArrayList
                    Dim xmlnode9 As XmlNodeList
                    xmlnode9 = node_rootnode.SelectNodes("GSTADDITIONALCESS")
                    For Each node9 As XmlNode In xmlnode9
                        Try
                            str_GSTADDITIONALCESS = node9.InnerText
                            arr_GSTADDITIONALCESS.Add(str_GSTADDITIONALCESS)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The row count follows the name list alone. A list shorter than that makes
                    ' Item(i) throw ArgumentOutOfRangeException, which is swallowed, leaving the
                    ' cell blank. Example: with 3 names and 2 HSN codes, the third row has an
                    ' empty column 3.
                    For i = 0 To xmlnode.Count - 1
                        ' Rows.Add appends at the end, so RowCount - 1 addresses the row just
                        ' added. The grid needs at least nine columns for cells 0 to 8.
                        Me.Dgv_GSTRates.Rows.Add()
                        Try
                            Me.Dgv_GSTRates.Rows(Me.Dgv_GSTRates.RowCount - 1).Cells(0).Value = arr_GSTRATENAME.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_GSTRates.Rows(Me.Dgv_GSTRates.RowCount - 1).Cells(1).Value = arr_GSTITEMOFGRPCount.Item(i)
                        Catch ex As Exception
                        End Try


                        Try
                            Me.Dgv_GSTRates.Rows(Me.Dgv_GSTRates.RowCount - 1).Cells(2).Value = arr_GSTAPPLFROM.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_GSTRates.Rows(Me.Dgv_GSTRates.RowCount - 1).Cells(3).Value = arr_GSTHSNCODE.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_GSTRates.Rows(Me.Dgv_GSTRates.RowCount - 1).Cells(4).Value = arr_GSTTAXTYPE.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_GSTRates.Rows(Me.Dgv_GSTRates.RowCount - 1).Cells(5).Value = arr_IGSTRATE.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_GSTRates.Rows(Me.Dgv_GSTRates.RowCount - 1).Cells(6).Value = arr_CGSTRATE.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_GSTRates.Rows(Me.Dgv_GSTRates.RowCount - 1).Cells(7).Value = arr_SGSTRATE.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_GSTRates.Rows(Me.Dgv_GSTRates.RowCount - 1).Cells(8).Value = arr_GSTADDITIONALCESS.Item(i)
                        Catch ex As Exception
                        End Try

                    Next

                Next


                ' GFName feeds both sheet-naming branches below: it is used directly when there
                ' are no rows and through ListOfSheetNames otherwise.
                GlobalVariable1.GFName = "GSTRate_DetailsGroupwise"
            Catch ex As Exception
                ' A parse or XPath failure ends here, before any worksheet is added.
                GlobalVariable1.EndProgressBar()

                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim sheetName As String = Nothing

            If Me.Dgv_GSTRates.RowCount = 0 Then

                ' Worksheets.Add with After inserts the sheet right after the current active sheet
                ' and makes it active, which is why every later call can go through ActiveSheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tempRecn_Sheets As String = GlobalVariable1.GFName
                Try
                    ' Gives "Mst_GSTRate_DetailsGroupwise", 28 characters, within Excel's
                    ' 31-character limit. A rename failure, such as a duplicate name, is swallowed
                    ' and the sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & tempRecn_Sheets

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Select()

                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Else

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tempRecn_Sheets As String = GlobalVariable1.GFName

                Try
                    Dim ListOfSheetNames As String = GlobalVariable1.ListOfSheetNames(tempRecn_Sheets)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ListOfSheetNames
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try

                ' Row 1 receives each grid column's HeaderText, so the pasted data must start at
                ' row 2.
                For R_Count = 0 To Me.Dgv_GSTRates.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, R_Count + 1) = Me.Dgv_GSTRates.Columns(R_Count).HeaderText.ToString()
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet

                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Headers are left out of the copy because they are already written; SelectAll
                    ' plus GetClipboardContent gives tab-separated Unicode text of every cell.
                    Me.Dgv_GSTRates.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Me.Dgv_GSTRates.SelectAll()
                    Dim s1 As String = TryCast(Me.Dgv_GSTRates.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    ' Setting the clipboard replaces whatever it held before, and Clear after the
                    ' paste leaves it empty.
                    Clipboard.SetText(s1, TextDataFormat.UnicodeText)
                    ' The target runs from A2 to the letter returned by ConvertToLetter for the
                    ' column count, ending at row RowCount + 1. For example, 5 rows end in row 6
                    ' because row 1 holds headers.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(CInt(Me.Dgv_GSTRates.ColumnCount)) & Me.Dgv_GSTRates.RowCount + 1, misValue).Select()

                    .Paste()
                    Clipboard.Clear()
                End With
                ' releaseObject1 receives this sheet reference after its last use; the formatting
                ' that follows reaches the sheet again through
                ' Globals.ThisAddIn.Application.ActiveSheet.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes puts the split directly under the
                ' header, so row 1 stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Resize the master worksheet columns.
                For m = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' AutoFit can make a column very wide; any width over 80 is capped at 80 and
                    ' the column switches to wrapped text. Example: an autofit width of 120
                    ' becomes 80, and long names wrap inside the cell.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1).select()
                Next

            End If

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            ' Each alignment step has its own Try so that one failure does not skip the rest:
            ' column A left, C (applicable-from) right, F to I (the three rates and cess) right,
            ' then the header row centred. These steps also run on the "No Record Found" sheet.
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:I2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
            Try
                ' Removes the temporary file used by the parse fallback; it is checked for
                ' existence first, and a locked or missing file is ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER" & "\T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER" & "\T_CAAT\" & "test_Db.XML")
                End If

            Catch ex As Exception
            End Try
            Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' With A1 selected, AutoFilter adds filter drop-downs to the contiguous block
                ' around it, which on the data sheet is the header row and the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' These run last, after the sheet has its final name, headers and data.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Any other failure ends here. EndProgressBar is called again at the end of this
            ' block, and screen updating and alerts are switched back on.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()

        End Try
    End Sub
End Class
