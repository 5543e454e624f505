' Builds a stock summary worksheet in the active Excel workbook from an ODBC data source and an
' XML export request. Inventory_GroupSummary first reads every stock group name over ODBC. It then
' puts an export request in the shared RequestXML field, calls Response_TallyRequest, cleans the
' XML reply and walks its name nodes and closing-balance nodes in parallel. Names that match a
' stock group become the current group heading, and other names become rows in Dgv_StockSummary
' tagged with that heading. The grid is then pasted into a new sheet through the clipboard, and
' the sheet is formatted, filtered and renamed.
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Xml
Imports System.Web
Imports PRISAREX_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in a fixed order: group names, XML request, parsing into the grid,
    ''' then sheet output. Connection and request failures show a message and exit early. A parse
    ''' failure also exits before any sheet is created. Most later formatting steps swallow their
    ''' own errors so that the remaining steps still run.
    ''' </summary>
    Public Sub Inventory_GroupSummary()
        ' Holds the cleaned stock group names, which are later used to tell group headings apart
        ' from item names in the XML reply.
        Dim StockGrpList As New ArrayList
        processThread.Show("Loading Group Summary Results...Please Wait")

        Try
            Dim odbcc As New System.Data.Odbc.OdbcConnection
            Dim ds As New DataTable

            Try
                ' The DSN is chosen by process bitness. If the size is neither 4 nor 8, odbcc
                ' keeps no connection string, so Open below throws and the outer Catch reports it.
                If IntPtr.Size = 4 Then
                    'THIS IS FOR 32 BIT MACHINE
                    odbcc = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;" + "DRIVER=Tally ODBC Driver;" + "SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    'THIS IS FOR 64 BIT MACHINE
                    odbcc = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            ' If the connection or query fails, the catch below reports the error and exits
            ' before any grid rows are added.
            Dim cmd = "Select $Name from StockGroup"
            ' Close sits in the Finally so the connection is released even when Fill throws; that
            ' exception still reaches the outer Catch.
            odbcc.Open()
            Try
                Dim da As New Odbc.OdbcDataAdapter(cmd, odbcc)
                da.Fill(ds)
            Finally
                odbcc.Close()
            End Try
            StockGrpList.Clear()
            For Each dr As DataRow In ds.Rows
                ' "?" and double quotes are stripped so these names match the display names in the
                ' XML, which loses "?" and &quot; in the same way further down. Without this,
                ' Contains would miss groups whose names hold those characters.
                StockGrpList.Add(dr.Item(0).ToString().Replace("?", "").Replace("""", ""))
            Next
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try

            Dim xmlstring As String = Nothing
            ' RequestXML is set before Response_TallyRequest is called because that call takes no
            ' arguments. The request asks for the Stock Summary report exploded, in XML form, with
            ' IsItemWise set to NO through a report modification.
            RequestXML = Nothing
            Try
                RequestXML = "<ENVELOPE>" &
            "<HEADER>" &
            "<VERSION>1</VERSION>" &
            "<TALLYREQUEST>Export</TALLYREQUEST>" &
            "<TYPE>DATA</TYPE>" &
            "<ID>Stock Summary</ID>" &
            "</HEADER>" &
            "<BODY>" &
            "<DESC>" &
            "<STATICVARIABLES>" &
            "<EXPLODEFLAG>YES</EXPLODEFLAG>" &
            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
            "</STATICVARIABLES>" &
            "<TDL>" &
            "<TDLMESSAGE>" &
            "<REPORT NAME=" & Chr(34) & "Stock Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "YES" & Chr(34) & ">" &
            "<ADD>SET: IsItemWise:" & Chr(34) & "NO" & Chr(34) & "</ADD>" &
            "</REPORT>" &
            "</TDLMESSAGE>" &
            "</TDL>" &
            "</DESC>" &
            "</BODY>" &
            "</ENVELOPE>"


                xmlstring = Nothing
                xmlstring = Response_TallyRequest()

                Try
                    ' A Nothing reply makes Replace throw; that is ignored here, and the Nothing
                    ' check further down ends the method without a message.
                    xmlstring = xmlstring.Replace("?", "")
                Catch

                End Try

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                System.Windows.Forms.MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' An empty reply ends the export silently after closing the progress display, before
            ' any sheet is added.
            If xmlstring = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim resultStr As String = xmlstring
                ' Encoded line breaks and &quot; are removed before parsing, so names lose
                ' embedded breaks and quotes.
                Dim reg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim dummyResult As String = reg.Replace(resultStr, "")
                xmlstring = dummyResult

            Catch ex As Exception

            End Try

            ' XML 1.0 does not allow control character 5 in content, so it is turned into a space
            ' before the reply is parsed.
            Try
                xmlstring = xmlstring.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim doc As XmlDocument = New XmlDocument()
                ' If the cleaned string still fails to parse, GetNewXMLFile is given it and the
                ' resulting test_Db.XML file is loaded instead. That file is deleted near the end
                ' of the method.
                Try
                    doc.Load(New StringReader(xmlstring))
                Catch ex As Exception

                    Call GetNewXMLFile(xmlstring)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try


                ' The absolute path "/ENVELOPE" matches only the root element, so the outer loop
                ' runs once per reply.
                Dim nodesnew As System.Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim CountID As Integer
                Dim group_childHead As String = ""
                Dim Group_Head As String = Nothing

                ' DSPACCNAME and DSPSTKINFO/DSPSTKCL are sibling lists under the envelope. They
                ' are paired by position: CountID is the index of the current name, and check_id
                ' walks the balance list until it reaches the same index.
                For Each node As System.Xml.XmlNode In nodesnew
                    CountID = 0

                    Dim DSPACCNAME As System.Xml.XmlNodeList = node.SelectNodes("DSPACCNAME")
                    For Each nodeAttribute As System.Xml.XmlNode In DSPACCNAME
                        ' Reset for each name so that a missing DSPDISPNAME gives an empty name
                        ' rather than the previous one.
                        group_childHead = ""

                        Try
                            group_childHead = nodeAttribute.SelectSingleNode("DSPDISPNAME").InnerText

                        Catch ex As Exception

                        End Try

                        Dim check_id As Integer = 0
                        Try
                            Dim nodesnewone As System.Xml.XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKCL")
                            For Each nodeElemant As System.Xml.XmlNode In nodesnewone
                                ' Only the balance node at the same position as the current name
                                ' is read. For example, the third DSPACCNAME (CountID 2) takes its
                                ' quantity, rate and amount from the third DSPSTKCL.
                                If CountID = check_id Then


                                    Dim CLQTY As String = Nothing
                                    Dim CLRATE As String = Nothing
                                    Dim CLAMTA As String = Nothing

                                    Try
                                        CLQTY = nodeElemant.SelectSingleNode("DSPCLQTY").InnerText

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        CLRATE = nodeElemant.SelectSingleNode("DSPCLRATE").InnerText

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        CLAMTA = nodeElemant.SelectSingleNode("DSPCLAMTA").InnerText

                                    Catch ex As Exception

                                    End Try

                                    ' GFName is set before the grid rows are added so that the
                                    ' parse error message and the sheet name below refer to this
                                    ' export.
                                    GFName = "StockItemList"

                                    Try
                                        ' A name found in the group list is not written to the
                                        ' grid; it becomes the heading for the following names.
                                        ' For example, a "Raw Materials" group followed by an item
                                        ' "Steel Rod" gives a row "Steel Rod" with "Raw Materials"
                                        ' in column 4. Items before the first group get an empty
                                        ' heading.
                                        If StockGrpList.Contains(group_childHead) Then
                                            Group_Head = group_childHead
                                        Else
                                            Dgv_StockSummary.Rows.Add()
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(0).Value = group_childHead
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(1).Value = CLQTY
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(2).Value = CLRATE
                                            ' The amount takes its sign from the quantity. A
                                            ' quantity of "-5 nos" with an amount of "500" stores
                                            ' "-500", while a positive quantity stores the amount
                                            ' with every "-" removed.
                                            If CLQTY IsNot Nothing AndAlso CLQTY.Contains("-") Then

                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = "-" & CLAMTA

                                            Else
                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = CLAMTA.Replace("-", "")

                                            End If
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(4).Value = Group_Head

                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                check_id += 1
                            Next
                        Catch ex As Exception

                        End Try

                        ' Incremented once per name, even when that name has no balance node, so
                        ' the position pairing stays aligned.
                        CountID += 1
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(GFName & ":" & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            GFName = "StockItemList"
            Dim m_XlRange1 As Object

            ' With no grid rows, the new sheet gets only a bold "No Record Found" in A1. The
            ' empty-row-2 check further down then clears it and writes "No Records Found".
            If Dgv_StockSummary.RowCount = 0 Then
                ' The second argument of Worksheets.Add is After, so the new sheet is placed right
                ' after the current active sheet and becomes the active sheet used by every later
                ' step.
                Dim exstwst As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sheetaliasName As String = GFName
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & sheetaliasName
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
                Dim exstwst As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sheetaliasName As String = GFName
                Try
                    ' The sheet name comes from ListOfSheetNames with a "Mst_" prefix. If that
                    ' lookup or the rename fails, the sheet keeps its default name.
                    Dim sheetname As String = ListOfSheetNames(sheetaliasName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & sheetname
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' The grid's header texts are written to row 1 by hand because the clipboard copy
                ' below excludes headers.
                For counts As Integer = 0 To Dgv_StockSummary.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, counts + 1) = Dgv_StockSummary.Columns(counts).HeaderText.ToString
                Next
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                m_XlRange1 = xlSheet
                m_XlRange1.Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid data goes to Excel through the clipboard, which replaces whatever the
                ' user had copied; it is cleared again after the paste.
                Dgv_StockSummary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_StockSummary.SelectAll()
                Dim SelectedContent As String = TryCast(Dgv_StockSummary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(SelectedContent, TextDataFormat.UnicodeText)
                ' The paste range starts at A2 and ends on row RowCount + 1, so a grid with 10
                ' rows fills rows 2 to 11 under the header row.
                m_XlRange1.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_StockSummary.ColumnCount) & (Dgv_StockSummary.RowCount + 1), misValue).Select()
                m_XlRange1.Paste()
                Clipboard.Clear()

                m_XlRange1 = Nothing
                ' Both the sheet reference and m_XlRange1 are dropped once the paste is done;
                ' later steps reach the sheet again through ActiveSheet.
                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
                ' long item names do not make very wide columns.
                For i = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True

                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

                Next
            End If
            Try
                ' Comma style is applied while rate and amount sit in C:D. The column move at the
                ' end shifts them to D:E.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Quantity, rate and amount (B to D at this point) are right-aligned, and the name
                ' and group columns are left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try

                ' Row 1 is left-aligned here, which overrides the centring set on it in the
                ' non-empty branch above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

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
                ' With And rather than AndAlso, all five cells are read. If row 2 is empty across
                ' A to E, the whole sheet (A1:XFD1048576) is cleared and replaced with a single
                ' "No Records Found" message.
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
                ' Removes the fallback file that may have been written during parsing, so a later
                ' run cannot load a stale copy.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' Column E, which holds the group heading, is cut and inserted before column B. The
            ' final order is name, group, quantity, rate, amount.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)

                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try
            ' The form closes only after the sheet is built. Early exits leave it open with the
            ' message shown.
            Me.Close()

        Catch ex As Exception
            ' Any error outside the inner handlers ends up here. DisplayAlerts is turned back on,
            ' and the message uses GFName so it names the export.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(GFName & ":" & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub

End Class
