' Pulls the GST unit-of-quantity setup out of Tally and writes it to a new Excel worksheet. A
' fixed XML export request goes to Response_TallyRequest, and the reply is cleaned with string and
' regex edits so three tag names become the names the parser reads. The reply is loaded into an
' XmlDocument, and three parallel lists of values fill the Dgv_GSTUQC grid, one row per position.
' The grid is then copied to a new sheet through the clipboard, or a "No Record Found" sheet is
' written when the grid is empty. Each step sits in its own Try block, so most failures are
' swallowed and the next step runs on whatever state is left.
Imports System.IO
Imports System.Xml
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop
Imports System.Data
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Linq

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Dgv_GSTUQC from a live Tally export and then builds a formatted worksheet from the
    ''' grid, so the grid must have at least three columns for the values to land.
    ''' </summary>
    Public Sub GSTUQC_SummaryShowUnmapped()
        Try
            ' The data source is dropped before Rows.Clear because a DataGridView bound to a
            ' source will not let its rows be cleared directly.
            Me.Dgv_GSTUQC.DataSource = Nothing
        Catch ex As Exception

        End Try
        Try
            Me.Dgv_GSTUQC.Rows.Clear()
        Catch ex As Exception

        End Try
        ' Screen updating and Excel alerts are turned off while the sheet is built, and only the
        ' outer Catch at the end turns both back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        Try
            WINCER_PF.processThread.Show("Extracting GST UQC, Summary and Show Unmapped...Please Wait")

            Dim xmlResp As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' Response_TallyRequest takes no argument, so this request reaches it through the
                ' shared GlobalVariable1.RequestXML field. It asks for the "GST UQC Setup" report
                ' in XML with the explode and show-all flags set to "No".
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST UQC Setup</ID></HEADER>" _
                                    & "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" _
                                    & "<TDL><TDLMESSAGE><REPORT NAME=""GST UQC Setup"" ISMODIFY=""Yes""><ADD> SET  : ExplodeFlag : ""No"" </ADD><ADD> SET : SVShowAll : ""No"" </ADD>" _
                                    & "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                xmlResp = Nothing

                xmlResp = Response_TallyRequest()

                Try
                    ' Every "?" in the reply is removed, values included, so a value such as
                    ' "Nos?" comes back as "Nos".
                    xmlResp = xmlResp.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                Try
                    Dim resp As String = xmlResp

                    ' These patterns are literal tag text, so only tags without attributes are
                    ' renamed: `<GSTUQCSTOCKNAME TYPE="String">` would keep its old name, and the
                    ' parser below would never see it. Each swap has its own Try, so a failed swap
                    ' leaves the text from the previous step.
                    Dim GSTUQCSTOCKNAME As New Regex("<GSTUQCSTOCKNAME>", RegexOptions.Compiled)
                    Dim GSTUQCSTOCKNAME_out As String = GSTUQCSTOCKNAME.Replace(resp, "<GSTUQCSETUPSYMBOL>")
                    xmlResp = GSTUQCSTOCKNAME_out

                Catch ex As Exception

                End Try

                Try
                    Dim resp As String = xmlResp

                    Dim GSTUQCSTOCKNAME As New Regex("</GSTUQCSTOCKNAME>", RegexOptions.Compiled)
                    Dim GSTUQCSTOCKNAME_out As String = GSTUQCSTOCKNAME.Replace(resp, "</GSTUQCSETUPSYMBOL>")
                    xmlResp = GSTUQCSTOCKNAME_out

                Catch ex As Exception

                End Try

                Try
                    Dim resp As String = xmlResp

                    ' BASEUNITS is renamed to GSTUQCSETUPFORMALNAME, the tag read into the second
                    ' grid column and also used to count the rows.
                    Dim BASEUNITS As New Regex("<BASEUNITS>", RegexOptions.Compiled)
                    Dim BASEUNITS_out As String = BASEUNITS.Replace(resp, "<GSTUQCSETUPFORMALNAME>")
                    xmlResp = BASEUNITS_out

                Catch ex As Exception

                End Try


                Try
                    Dim resp As String = xmlResp

                    Dim BASEUNITS As New Regex("</BASEUNITS>", RegexOptions.Compiled)
                    Dim BASEUNITS_out As String = BASEUNITS.Replace(resp, "</GSTUQCSETUPFORMALNAME>")
                    xmlResp = BASEUNITS_out

                Catch ex As Exception

                End Try

                Try
                    Dim resp As String = xmlResp

                    ' GSTUQCSTKALTUNIT is renamed to GSTREPUOM, the tag read into the third grid
                    ' column.
                    Dim ADDITIONALUNITS As New Regex("<GSTUQCSTKALTUNIT>", RegexOptions.Compiled)
                    Dim ADDITIONALUNITS_out As String = ADDITIONALUNITS.Replace(resp, "<GSTREPUOM>")
                    xmlResp = ADDITIONALUNITS_out

                Catch ex As Exception

                End Try


                Try
                    Dim resp As String = xmlResp

                    Dim ADDITIONALUNITS As New Regex("</GSTUQCSTKALTUNIT>", RegexOptions.Compiled)
                    Dim ADDITIONALUNITS_out As String = ADDITIONALUNITS.Replace(resp, "</GSTREPUOM>")
                    xmlResp = ADDITIONALUNITS_out

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only a failure while building or sending the request reaches here, because each
                ' edit above catches its own errors.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic a String compared with Nothing is also equal when it is "", so an
            ' empty reply stops the method here as well.
            If xmlResp = Nothing Then
                EndProgressBar()
                Return
            End If

            Try
                Dim resp As String = xmlResp

                ' Encoded line breaks and &quot; entities are removed, so values lose their
                ' embedded newlines and double quotes.
                Dim newLineRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = newLineRegex.Replace(resp, "")
                xmlResp = result

            Catch ex As Exception

            End Try
            Try
                ' Chr(05) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before the document is parsed.
                xmlResp = xmlResp.Replace(Chr(05), " ")
            Catch ex As Exception

            End Try
            Try
                Dim doc As New XmlDocument()

                Try
                    doc.Load(New IO.StringReader(xmlResp))
                Catch ex As Exception

                    ' When the text cannot be parsed directly, GetNewXMLFile is given the reply
                    ' and the document is read from test_Db.XML instead. That file is deleted near
                    ' the end of the method.
                    GetNewXMLFile(xmlResp)
                    doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try

                ' The absolute path "/ENVELOPE" matches the root element at most, so the outer
                ' loop runs at most once. The child lookups below only find tags sitting directly
                ' under ENVELOPE.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node As XmlNode In nodes

                    'Subgroup

                    Dim subGRPNode As XmlNodeList = node.SelectNodes("GSTUQCSETUPSYMBOL")
                    Dim SubGRP As String = Nothing
                    ' The three ArrayLists are parallel: the value at index j in each list belongs
                    ' to grid row j. Values are matched by position only, not by any shared key.
                    Dim alSubGRP As New ArrayList
                    For Each subgrpTemp As XmlNode In subGRPNode

                        Try
                            SubGRP = subgrpTemp.InnerText
                            alSubGRP.Add(SubGRP)
                        Catch ex As Exception

                        End Try

                    Next


                    'Group

                    Dim groupNode As XmlNodeList = node.SelectNodes("GSTUQCSETUPFORMALNAME")
                    Dim Group As String = Nothing
                    Dim alGroup As New ArrayList
                    For Each groupTemp As XmlNode In groupNode

                        Try
                            Group = groupTemp.InnerText
                            alGroup.Add(Group)
                        Catch ex As Exception

                        End Try

                    Next

                    '**********************************************************************************************************
                    'GstUNIt


                    Dim GstUnitNode As XmlNodeList = node.SelectNodes("GSTREPUOM")
                    Dim GstUnit As String = Nothing
                    Dim alGstUnit As New ArrayList
                    For Each GstUnitTemp As XmlNode In GstUnitNode

                        Try
                            GstUnit = GstUnitTemp.InnerText
                            alGstUnit.Add(GstUnit)
                        Catch ex As Exception

                        End Try

                    Next

                    ' The number of rows comes from the formal-name count alone. If there are 3
                    ' formal names but only 2 symbols, row 3 gets an empty first cell, and any
                    ' extra symbols or units beyond 3 are dropped.
                    For j As Integer = 0 To groupNode.Count - 1

                        Me.Dgv_GSTUQC.Rows.Add()


                        Try

                            ' Item(j) throws when the list is shorter than the formal-name list.
                            ' The exception is swallowed, so the cell is simply left blank.
                            Me.Dgv_GSTUQC.Rows(Me.Dgv_GSTUQC.RowCount - 1).Cells(0).Value = alSubGRP.Item(j)
                        Catch ex As Exception

                        End Try
                        Try
                            Me.Dgv_GSTUQC.Rows(Me.Dgv_GSTUQC.RowCount - 1).Cells(1).Value = alGroup.Item(j)
                        Catch ex As Exception

                        End Try
                        Try
                            Me.Dgv_GSTUQC.Rows(Me.Dgv_GSTUQC.RowCount - 1).Cells(2).Value = alGstUnit.Item(j)
                        Catch ex As Exception

                        End Try

                    Next

                Next
                ' GFName is set only after parsing succeeds, and it becomes the base of the sheet
                ' name in both branches below.
                GFName = "GSTUQC_Summary_Unmapped"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Return
            End Try

            Dim LastSheet As String = Nothing

            If Dgv_GSTUQC.RowCount = 0 Then

                ' Worksheets.Add makes the new sheet active, so every later ActiveSheet call works
                ' on this new sheet.
                Dim SheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim gs As String = GFName
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & gs

                Catch ex As Exception

                    ' If the plain name cannot be set (for example, a sheet with that name already
                    ' exists), the current millisecond is added and the result passed through
                    ' ListOfSheetNames.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_" & gs & DateAndTime.Now.Millisecond)
                End Try


                SheetName.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else

                Dim SheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim gs As String = GFName
                Try

                    ' In this branch the name always passes through ListOfSheetNames first. The
                    ' fallback repeats that call and adds the current millisecond.
                    Dim l3 As String = ListOfSheetNames(gs)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & l3
                Catch ex As Exception

                    Dim l3 As String = ListOfSheetNames(gs)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & l3 & DateAndTime.Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 gets the grid's column headers, because the clipboard copy below leaves
                ' them out.
                For i As Integer = 0 To Dgv_GSTUQC.Columns.Count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_GSTUQC.Columns(i).HeaderText.ToString

                Next
                Dim obk As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With obk
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    Dgv_GSTUQC.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    Dgv_GSTUQC.SelectAll()

                    ' The whole grid is put on the clipboard as tab-separated Unicode text and
                    ' then pasted into the sheet, which replaces any text already on the
                    ' clipboard.
                    Dim strExtract As String = TryCast(Dgv_GSTUQC.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    Clipboard.SetText(strExtract, TextDataFormat.UnicodeText)

                    ' The paste range starts below the headers. With 3 columns and 10 rows it
                    ' becomes A2:C11, since the last row is RowCount + 1.
                    .Range("A2:" & ConvertToLetter(Dgv_GSTUQC.ColumnCount) & CStr(Dgv_GSTUQC.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(obk)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop


                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before freezing keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Autofit can make a column very wide, so any column wider than 80 is capped at 80
                ' and its text wraps instead.
                For srvn As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, srvn + 1).entirecolumn.select()

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, srvn + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, srvn + 1).select()


                Next
            End If



            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            EndProgressBar()
            Try
                ' The fallback file from the parse step is removed whether or not it was used.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 adds filter buttons to the header row of the current region.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' Here a sheet counts as empty when the first five cells of row 2 are blank. In
                ' the empty branch that is always true, so the sheet is cleared and "No Record
                ' Found" is replaced with "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing _
                And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing _
                And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' This handler catches any error not caught inside and is the only place that turns
            ' screen updating and alerts back on.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()

        End Try
    End Sub
End Class
