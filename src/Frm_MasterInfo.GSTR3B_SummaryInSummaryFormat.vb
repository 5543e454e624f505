' Pulls a GSTR-3B summary from an XML export service, shows it in the Dgv_GSTR3B grid and copies
' it onto a new worksheet of the active Excel workbook. Control runs in one pass: build the
' request in RequestXML, fetch the reply with Response_TallyRequest, clean the text, parse it into
' eight parallel lists, and fill one grid row per particulars entry. The grid is then pasted into
' a new sheet through the clipboard and formatted. RequestXML, GFName and pfFolderPath are fields
' shared with the rest of the form, and the progress window opened by processThread.Show is closed
' through EndProgressBar. Most steps sit in their own empty Try blocks, so a failure there is
' dropped and the next step still runs; the request, parse and outer blocks end the run with a
' message box.
Imports Microsoft.Office.Core
Imports System
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports PRISAREX_DLL
Imports PRISAREX_PF
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Xml
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Interop
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports PRISAREX_TABLES
Imports System.Net.NetworkInformation
Imports System.Windows.Forms
Imports T_CAAT.GlobalVariable1
Imports System.Collections
Imports System.Text.RegularExpressions

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub GSTR3B_SummaryInSummaryFormat()

        Try

            ' Rows.Clear throws on a data-bound DataGridView, so the grid is unbound first; each
            ' step has its own Try so an already unbound or empty grid does not stop the other.
            Dgv_GSTR3B.DataSource = Nothing

        Catch ex As Exception

        End Try

        Try

            Dgv_GSTR3B.Rows.Clear()

        Catch ex As Exception

        End Try

        ' With DisplayAlerts off, Excel shows no confirmation prompts, such as the one for
        ' deleting column A later on. The error paths turn ScreenUpdating back on before showing a
        ' message.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try

            processThread.Show("Extracting GSTR-3B Summary in Summary format...Please Wait")


            Dim Response As String = Nothing
            ' RequestXML is a field, not a local, and is reset here before the new request text is
            ' assigned.
            RequestXML = Nothing
                Try
                ' Asks for an XML export of the report "GSTR3B Trgl" and modifies it with two SET
                ' lines that turn ExplodeFlag and vIsGSTTableWiseView to "No". Doubled quotes
                ' inside the VB literal become single quote characters in the request.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTR3B Trgl</ID></HEADER>" &
                                                        "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" &
                                                        "<TDL><TDLMESSAGE><REPORT NAME=""GSTR3B Trgl"" ISMODIFY=""Yes"">" &
                                                        "<ADD> SET  : ExplodeFlag : ""No"" </ADD>" &
                                                        "<ADD> SET : vIsGSTTableWiseView : ""No"" </ADD>" &
                                                        "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Response = Nothing

                ' Response_TallyRequest takes no argument; RequestXML is assigned immediately
                ' before it.
                Response = Response_TallyRequest()

                Try
                    ' Removes every question mark from the reply. The Try covers a reply of
                    ' Nothing, on which Replace throws.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try

                Try

                    HttpReplace()

                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failure anywhere in the request block closes the progress window and restores
                ' screen updating before the message, then leaves the method.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub
            End Try

            Try

                HttpReplace()

            Catch ex As Exception

            End Try

            '--------------------------------
            If Response = Nothing Then
                ' VB's = on strings treats Nothing and "" as equal, so an empty reply also ends
                ' the run here, with the progress window closed and no message shown.
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim inputString As String = Response
                ' Strips the encoded CR/LF pair, a lone LF, a lone CR and the quote entity, so the
                ' parsed text carries no line breaks or double quotes; for example "A&quot;B"
                ' becomes "AB". The pair is listed first so it is removed as one match.
                Dim r As New Regex("&#13;&#10;|" & "&#10;|" & "&#13;|" & "&quot;", RegexOptions.Compiled)
                Dim result As String = r.Replace(inputString, "")
                Response = result
            Catch ex As Exception

            End Try

            Try
                ' U+0005 is not a legal character in XML 1.0 and would make XmlDocument.Load fail,
                ' so each one becomes a space.
                Response = Response.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try


            Try

                Dim doc As New XmlDocument

                Try
                    ' Parsing is tried straight from the string first. If that throws,
                    ' GetNewXMLFile(Response) runs and the document is loaded from test_Db.XML
                    ' instead; that file is deleted near the end of the method.
                    doc.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try


                ' An absolute path that matches the document element only when it is named
                ' ENVELOPE, so the loop runs at most once. Any other root name gives zero passes
                ' and an empty grid.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each node As XmlNode In nodes

                    ' Only direct children of ENVELOPE are read. The eight lists built below are
                    ' paired by position: entry n of each list belongs to grid row n.
                    Dim SNonodes As XmlNodeList = node.SelectNodes("GSTTABLENUMBER")

                    Dim insertsno As String = Nothing
                    '------------------------------------------
                    Dim arraylistDesp As New ArrayList
                    For Each qtynode As XmlNode In SNonodes
                        '-----------------------------------
                        Try
                            insertsno = qtynode.InnerText

                            ' The table number is kept unchanged and lands in grid column 0, which
                            ' is removed from the worksheet later.
                            arraylistDesp.Add(insertsno)

                        Catch ex As Exception

                        End Try

                        '--------------------------
                    Next

                    Dim Despnodes As XmlNodeList = node.SelectNodes("GSTVCHPARTICULARS")

                    Dim despatchdocno As String = Nothing
                    Dim arraylistDdoc As New ArrayList
                    For Each Despnode As XmlNode In Despnodes
                        '-----------------------------------
                        Try
                            despatchdocno = Despnode.InnerText

                            arraylistDdoc.Add(despatchdocno)

                        Catch ex As Exception

                        End Try

                        '---------------------
                    Next

                    Dim Destinationnodes As XmlNodeList = node.SelectNodes("GSTVCHASSESSABLEVALUE")
                    Dim Destination As String = Nothing
                    Dim arrayDestination As New ArrayList
                    For Each Destinationnode As XmlNode In Destinationnodes
                        '-----------------------------------
                        Try
                            Destination = Destinationnode.InnerText

                            Try
                                ' Every hyphen is stripped, not only a leading one, so "-2500.00"
                                ' is stored as "2500.00" and the sign is lost. Values stay
                                ' strings.
                                Destination = Destination.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arrayDestination.Add(Destination)

                        Catch ex As Exception

                        End Try

                        '---------------------
                    Next

                    ' The IGST, CGST, SGST, cess and total tax lists below follow the same pattern
                    ' as the assessable value: read the inner text, drop hyphens, append in
                    ' document order.
                    Dim sampelyesnodes As XmlNodeList = node.SelectNodes("GSTVCHIGSTAMOUNT")

                    Dim sampelyes As String = Nothing
                    Dim arraysampelyes As New ArrayList
                    For Each sampelyesnode As XmlNode In sampelyesnodes
                        '-----------------------------------
                        Try
                            sampelyes = sampelyesnode.InnerText

                            Try
                                sampelyes = sampelyes.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arraysampelyes.Add(sampelyes)

                        Catch ex As Exception

                        End Try

                        '---------------------
                    Next

                    Dim GRnnodes As XmlNodeList = node.SelectNodes("GSTVCHCGSTAMOUNT")

                    Dim GRnno As String = Nothing
                    Dim arraylistGRn As New ArrayList
                    For Each GRnnode As XmlNode In GRnnodes
                        '-----------------------------------
                        Try
                            GRnno = GRnnode.InnerText

                            Try
                                GRnno = GRnno.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arraylistGRn.Add(GRnno)

                        Catch ex As Exception

                        End Try

                            '---------------------
                    Next

                    Dim Godownnodes As XmlNodeList = node.SelectNodes("GSTVCHSGSTAMOUNT")

                    Dim Godown As String = Nothing
                    Dim arrayGodown As New ArrayList
                    For Each Godownnode As XmlNode In Godownnodes
                        '-----------------------------------
                        Try
                            Godown = Godownnode.InnerText

                            Try
                                Godown = Godown.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arrayGodown.Add(Godown)

                        Catch ex As Exception

                        End Try

                            '---------------------
                    Next

                    Dim Despatchnodes As XmlNodeList = node.SelectNodes("GSTVCHADDCESSAMOUNT")

                    Dim Despatch As String = Nothing
                    Dim arrayDespatch As New ArrayList
                    For Each Despatchnode As XmlNode In Despatchnodes
                        '-----------------------------------
                        Try
                            Despatch = Despatchnode.InnerText

                            Try
                                Despatch = Despatch.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arrayDespatch.Add(Despatch)

                        Catch ex As Exception

                        End Try

                        '---------------------
                    Next

                    Dim Dueonnodes As XmlNodeList = node.SelectNodes("GSTVCHTOTALTAXAMOUNT")

                    Dim Dueon As String = Nothing
                    Dim arrayDueon As New ArrayList
                    For Each Dueonnode As XmlNode In Dueonnodes
                        '-----------------------------------
                        Try
                            Dueon = Dueonnode.InnerText

                            Try
                                Dueon = Dueon.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arrayDueon.Add(Dueon)

                        Catch ex As Exception

                        End Try

                        '---------------------
                    Next


                    ' The row count comes from the GSTVCHPARTICULARS list only. If another list is
                    ' shorter, Item(ii) throws ArgumentOutOfRangeException and that cell stays
                    ' blank; for example, 12 particulars and 11 IGST entries leave column 3 of row
                    ' 12 empty. Extra entries in a longer list are never shown.
                    For ii = 0 To Despnodes.Count - 1 Step +1

                        Me.Dgv_GSTR3B.Rows.Add()

                        Try
                            ' RowCount - 1 is the last row. It is the row Rows.Add just appended
                            ' when the grid shows no new-row placeholder.
                            Me.Dgv_GSTR3B(0, Dgv_GSTR3B.RowCount - 1).Value = arraylistDesp(ii)
                        Catch ex As Exception

                        End Try

                        '--------------------
                        Try
                            Me.Dgv_GSTR3B(1, Dgv_GSTR3B.RowCount - 1).Value = arraylistDdoc.Item(ii)
                        Catch ex As Exception

                        End Try

                        '-------------------------
                        Try
                            Me.Dgv_GSTR3B(2, Dgv_GSTR3B.RowCount - 1).Value = arrayDestination.Item(ii)
                        Catch ex As Exception

                        End Try

                        '----------------------
                        Try
                            Me.Dgv_GSTR3B(3, Dgv_GSTR3B.RowCount - 1).Value = arraysampelyes.Item(ii)
                        Catch ex As Exception

                        End Try
                        '-------------------------
                        Try
                            Me.Dgv_GSTR3B(4, Dgv_GSTR3B.RowCount - 1).Value = arraylistGRn.Item(ii)
                        Catch ex As Exception

                        End Try

                        '----------------------------
                        Try
                            Me.Dgv_GSTR3B(5, Dgv_GSTR3B.RowCount - 1).Value = arrayGodown.Item(ii)
                        Catch ex As Exception

                        End Try
                        '---------------------
                        Try
                            Me.Dgv_GSTR3B(6, Dgv_GSTR3B.RowCount - 1).Value = arrayDespatch.Item(ii)
                        Catch ex As Exception

                        End Try

                        '-----------------------
                        Try

                            Me.Dgv_GSTR3B(7, Dgv_GSTR3B.RowCount - 1).Value = arrayDueon.Item(ii)
                        Catch ex As Exception

                        End Try

                    Next

                Next

                ' "Mst_" plus this name is 31 characters, which is Excel's maximum length for a
                ' sheet name.
                GFName = "GSR3B_Summary_SummaryFormat"

            Catch ex As Exception
                ' A parse or grid-fill failure closes the progress window, shows the message,
                ' restores screen updating and leaves before any sheet is added.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim FormatWorksheetName As String = Nothing

            If Dgv_GSTR3B.RowCount = 0 Then

                ' Adds the sheet after the active one, which is looked up by its name. The new
                ' sheet becomes active, so every later ActiveSheet reference means it.
                Dim newObj2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim ws As String = GFName

                Try
                    ' If the rename fails, for example because the name is already taken, the
                    ' sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ws
                Catch ex As Exception

                End Try

                newObj2.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                ' This text sits in column A, which is deleted further down. The row 2 check near
                ' the end then writes "No Records Found" back onto the sheet.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Else

                Dim newObj2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim ws As String = GFName

                Try
                    ' The return value of ListOfSheetNames(ws) becomes the suffix. If that rename
                    ' throws, Now.Millisecond (0 to 999) is appended, giving names like
                    ' "Mst_...457". The second attempt has no guard of its own, so its failure
                    ' reaches the outer handler.
                    Dim VastrRet As String = ListOfSheetNames(ws)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & VastrRet

                Catch ex As Exception

                    Dim VastrRet As String = ListOfSheetNames(ws)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & VastrRet & Now.Millisecond


                End Try

                Try

                    Delimiters()

                Catch ex As Exception

                End Try

                For i As Integer = 0 To Dgv_GSTR3B.Columns.Count - 1 Step +1
                    ' Row 1 receives the grid's header texts, one column per grid column, before
                    ' the data is pasted below it.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_GSTR3B.Columns(i).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim Missing As Object = System.Reflection.Missing.Value

                With xlWorkSheet
                    .Range("A1", Missing).EntireRow.Font.Bold = True

                    Dim s1 As String

                    ' Copying without header text keeps the clipboard block to data rows only,
                    ' because the headers are already in row 1.
                    Dgv_GSTR3B.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    Dgv_GSTR3B.SelectAll()

                    ' GetClipboardContent gives the selected cells as Unicode text, with cells
                    ' split by tabs and rows by line breaks. The paste spreads that text over the
                    ' sheet's cells.
                    s1 = TryCast(Dgv_GSTR3B.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    Clipboard.SetText(s1, TextDataFormat.UnicodeText)

                    ' Starts in row 2 and ends at row RowCount + 1 to allow for the header row;
                    ' with 5 grid rows the range ends in row 6. ConvertToLetter(ColumnCount)
                    ' supplies the last column letter.
                    .Range("A2:" & ConvertToLetter(Dgv_GSTR3B.ColumnCount) & CStr(Dgv_GSTR3B.RowCount + 1), Missing).Select()
                    .Paste()

                    ' SetText has already replaced whatever the user had on the clipboard;
                    ' clearing it afterwards leaves the clipboard empty.
                    Clipboard.Clear()
                End With

                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Rows(2).Select()
                    ' Freezing with row 2 selected keeps row 1, the header row, visible while
                    ' scrolling.
                    .Application.ActiveWindow.FreezePanes = True
                End With

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                    With .cells(1, 1).EntireRow
                        .font.bold = True
                    End With

                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' The loop counter is an Object, so the arithmetic and the cell calls are
                ' late-bound. It walks each used column after the autofit.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step +1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()

                    ' Caps autofit widths at 80 and wraps text in those columns. A column fitted
                    ' to 95 becomes 80 with wrapping on, while one at 60 is left alone.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()


                Next

            End If


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Try

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A2").Select()
                End With
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Right-aligns the whole of column A, the table number column, before it is
                ' removed a few steps later.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Selecting C2:J2 and expanding it to entire columns right-aligns columns C
                    ' through J in full, header row included.
                    .Range("C2:J2").Select()
                End With
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try


            ' Deleting column A shifts every column one place left, so the later references to A1
            ' and B:I address the shifted layout. The column removed here is the first grid
            ' column, taken from GSTTABLENUMBER.
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Columns("A:A").Select()
                End With

                With Globals.ThisAddIn.Application.Selection
                    .Delete()
                End With
            Catch ex As Exception

            End Try

            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Re-centres row 1 once the columns have shifted left.
                    .Range("A1").Select()
                End With
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try

                With Globals.ThisAddIn.Application.ActiveSheet
                    ' After the column deletion, the grid columns that were in C:J sit in B:I.
                    .Columns("B:I").EntireColumn.Select()
                End With
                With Globals.ThisAddIn.Application.Selection
                    ' Comma is Excel's built-in number style, applied to the shifted amount
                    ' columns.
                    .Style = "Comma"
                End With
            Catch ex As Exception

            End Try


            ' The progress window closes before the temporary file cleanup and the final sheet
            ' tidy-up.
            EndProgressBar()

            Try

                ' Deletes the fallback file whenever it exists, whether or not the fallback load
                ' was used in this run.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter with no arguments toggles filter arrows on the region around A1; on a
                ' freshly added sheet this turns them on.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try

            Try

                ' Both calls share one Try, so if the first throws, the second is skipped.
                HormoniseColName()

                HormoniseWorksheetName()

            Catch ex As Exception

            End Try

            Try

                ' And, unlike AndAlso, evaluates all five cells. After column A was deleted, the
                ' empty-result sheet has nothing in row 2, so it takes this branch and gets its
                ' message back in A1.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And _
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And _
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And _
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And _
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                    ' A1:XFD1048576 spans every cell of a worksheet in the current Excel grid
                    ' size, so this clears the whole sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).value = "No Records Found"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                End If

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception

            ' An error outside the inner handlers turns both ScreenUpdating and DisplayAlerts back
            ' on.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndProgressBar()
        End Try

    End Sub

End Class
