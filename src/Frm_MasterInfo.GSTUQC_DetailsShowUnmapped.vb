' Fetches a GST UQC setup export as XML, loads it into the Dgv_GSTUQC grid, and copies the grid
' onto a new Excel worksheet. The single method works as a pipeline: build RequestXML, call
' Response_TallyRequest, rename alternative element names so every value sits under one of three
' tag names, parse with XmlDocument, fill three grid columns, then paste the grid into the sheet
' through the clipboard and format it. It shares RequestXML, GFName, pfFolderPath and the grid
' with the rest of the form. Most steps have their own Try with an empty Catch, so a failing step
' is skipped and the run goes on. Failures in the request stage, the parse-and-fill stage or any
' unguarded statement end the run with a message box.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.Office.Tools.Ribbon
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Win32.TaskScheduler
Imports System.Xml.XPath

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub GSTUQC_DetailsShowUnmapped()
        Try
            ' Unbinding comes first because DataGridView.Rows.Clear throws while the grid is
            ' data-bound. Each step is in its own Try so that one failing does not block the
            ' other.
            Dgv_GSTUQC.DataSource = Nothing
        Catch ex As Exception

        End Try
        Try
            Dgv_GSTUQC.Rows.Clear()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            PRISAREX_PF.processThread.Show("Extracting GST UQC, Details and Show Unmapped...Please Wait")
            Dim XMLResponse As String = Nothing
            ' RequestXML is class-level state, not a local. It is assigned here, just before
            ' Response_TallyRequest is called with no arguments.
            RequestXML = Nothing
            Try
                ' Asks for the report named GST UQC Setup in XML format, with ExplodeFlag set to
                ' Yes and SVShowAll set to No.
                RequestXML = "<ENVELOPE>" &
            "<HEADER>" &
            "<VERSION>1</VERSION>" &
            "<TALLYREQUEST>Export</TALLYREQUEST>" &
            "<TYPE>Data</TYPE>" &
            "<ID>GST UQC Setup</ID>" &
            "</HEADER>" &
            "<BODY>" &
            "<DESC>" &
            "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" &
            "<TDL><TDLMESSAGE>" &
            "<REPORT NAME=""GST UQC Setup"" ISMODIFY=""Yes"">" &
            "<ADD> SET  : ExplodeFlag : ""Yes"" </ADD>" &
            "<ADD> SET : SVShowAll : ""No"" </ADD>" &
            "</REPORT>" &
            "</TDLMESSAGE></TDL>" &
            "</DESC>" &
            "</BODY></ENVELOPE>"
                'TALLY CONNECTION
                XMLResponse = Nothing
                XMLResponse = Response_TallyRequest()

                Try
                    ' XML 1.0 forbids the control character &#4;, even as a reference, so
                    ' XmlDocument.Load would fail on it. If the response is Nothing, Replace
                    ' throws and the catch skips the step.
                    XMLResponse = XMLResponse.Replace("&#4;", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Try
                    Dim input As String = XMLResponse
                    Dim pattern As String = "<GSTUQCSTOCKNAME>"
                    Dim replacement As String = "<GSTUQCSETUPSYMBOL>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    XMLResponse = result
                Catch ex As Exception

                End Try
                Try
                    Dim input As String = XMLResponse
                    Dim pattern As String = "</GSTUQCSTOCKNAME>"
                    Dim replacement As String = "</GSTUQCSETUPSYMBOL>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    XMLResponse = result
                Catch ex As Exception

                End Try
                Try
                    Dim input As String = XMLResponse
                    Dim pattern As String = "<BASEUNITS>"
                    Dim replacement As String = "<GSTUQCSETUPFORMALNAME>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    XMLResponse = result
                Catch ex As Exception

                End Try
                Try
                    Dim input As String = XMLResponse
                    Dim pattern As String = "</BASEUNITS>"
                    Dim replacement As String = "</GSTUQCSETUPFORMALNAME>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    XMLResponse = result
                Catch ex As Exception

                End Try
                Try
                    Dim input As String = XMLResponse
                    Dim pattern As String = "<GSTUQCSTKALTUNIT>"
                    Dim replacement As String = "<GSTREPUOM>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    XMLResponse = result
                Catch ex As Exception

                End Try
                Try
                    Dim input As String = XMLResponse
                    Dim pattern As String = "</GSTUQCSTKALTUNIT>"
                    Dim replacement As String = "</GSTREPUOM>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    XMLResponse = result
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Closes the progress display and tells the user before leaving. DisplayAlerts is
                ' not reset on this path.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string. So both a missing reply and an empty reply end the run silently here.
            If XMLResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = XMLResponse
                ' Removes encoded line breaks and &quot; from values, so each value stays on
                ' one line in the grid and in the pasted text.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                XMLResponse = result
            Catch ex As Exception

            End Try
            Try
                ' Character code 5 is replaced with a space rather than removed, so the text on
                ' either side stays separated.
                XMLResponse = XMLResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim doc As XmlDocument
                doc = New XmlDocument()
                Try
                    doc.Load(New StringReader(XMLResponse))
                Catch ex As Exception
                    GetNewXMLFile(XMLResponse)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try
                Dim node As XmlNodeList
                ' An absolute path to the root element, so this loop runs at most once. The three
                ' tag lists are read as direct children of ENVELOPE, in document order.
                node = doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each vNode As XmlNode In node
                    Dim ngroupNodes As XmlNodeList = vNode.SelectNodes("GSTUQCSETUPSYMBOL")
                    Dim nName As String = Nothing
                    Dim arrayList As ArrayList = New ArrayList()
                    ' Values are kept in document order. Grid row i pairs the i-th value of each
                    ' list, so the lists must line up by position for the columns to match.
                    For Each rNode As XmlNode In ngroupNodes
                        Try
                            nName = rNode.InnerText
                            arrayList.Add(rNode.InnerText)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nNode As XmlNodeList = vNode.SelectNodes("GSTUQCSETUPFORMALNAME")
                    Dim nName2 As String = Nothing
                    Dim arrayList2 As ArrayList = New ArrayList()
                    For Each r4Node As XmlNode In nNode
                        Try
                            nName2 = r4Node.InnerText
                            arrayList2.Add(r4Node.InnerText)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim aNode As XmlNodeList = vNode.SelectNodes("GSTREPUOM")
                    Dim aName1 As String = Nothing
                    Dim aArrayList1 As ArrayList = New ArrayList()
                    For Each a1Node As XmlNode In aNode
                        Try
                            aName1 = a1Node.InnerText
                            aArrayList1.Add(a1Node.InnerText)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The row count comes from the formal-name list alone. If it has 5 entries and
                    ' the symbol list has 4, row 5 gets no symbol: arrayList(4) throws, the Catch
                    ' swallows it, and that cell stays empty. Any symbols or UQCs past the fifth
                    ' are dropped.
                    For i = 0 To nNode.Count - 1
                        Dgv_GSTUQC.Rows.Add()
                        Try
                            ' After Rows.Add, RowCount - 1 is taken as the index of the row just
                            ' added.
                            Dgv_GSTUQC.Rows(Dgv_GSTUQC.RowCount - 1).Cells(0).Value = arrayList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTUQC.Rows(Dgv_GSTUQC.RowCount - 1).Cells(1).Value = arrayList2(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTUQC.Rows(Dgv_GSTUQC.RowCount - 1).Cells(2).Value = aArrayList1(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next
                ' GFName is shared form state. It is read below as the base for the new sheet's
                ' name.
                GFName = "GSTUQC_Details_Unmapped"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim frmTitle As String = Nothing
            ' With no grid rows, a sheet is still added and holds only a bold message in A1.
            If Dgv_GSTUQC.RowCount = 0 Then
                ' Worksheets.Add makes the new sheet active, so the ActiveSheet rename on the next
                ' lines applies to it.
                Dim wSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetNamed As String = GFName
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & Convert.ToString(SheetNamed)
                Catch ex As Exception

                End Try
                wSheet.Select()
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else
                Dim wSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetNamed As String = GFName
                Try
                    Dim renameSheetName As String = ListOfSheetNames(SheetNamed)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & Convert.ToString(renameSheetName)
                Catch ex As Exception
                    Dim tempName = ListOfSheetNames(SheetNamed)
                    ' Excel rejects a sheet name that clashes or is invalid. On failure, the
                    ' current millisecond (0 to 999) is appended as a second try, which is not
                    ' guaranteed to be unique.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & Convert.ToString(tempName & Now.Millisecond)
                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 receives the grid's header texts, one column per grid column. The data
                ' rows are pasted from row 2 down.
                For i = 0 To Dgv_GSTUQC.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_GSTUQC.Columns(i).HeaderText.ToString
                Next
                Dim Wsh1 = Globals.ThisAddIn.Application.ActiveSheet
                Dim missing1 As Object = System.Reflection.Missing.Value
                With Wsh1
                    With .Range("A1", missing1).EntireRow.Font
                        .Bold = True
                    End With
                End With
                ' Copying without header text puts only the data on the clipboard as tab-separated
                ' Unicode text. When pasted, Excel splits each tab into the next cell and each
                ' line into the next row.
                Dgv_GSTUQC.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_GSTUQC.SelectAll()
                Dim result As String = TryCast(Dgv_GSTUQC.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)

                With Wsh1
                    ' The target starts at A2 and ends on row RowCount + 1 to leave room for the
                    ' header. For example, 10 grid rows end on row 11.
                    .Range("A2:" & ConvertToLetter(Dgv_GSTUQC.ColumnCount) & Dgv_GSTUQC.RowCount + 1, missing1).Select
                    .Paste()
                End With
                ' Clears the copied grid text from the clipboard. This also drops whatever the
                ' user had copied before the run.
                Clipboard.Clear()
                With Wsh1
                    releaseObject1(Wsh1)
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' FreezePanes splits above the selected row, so selecting row 2 keeps the header
                ' row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Caps each autofitted column at width 80 and turns on wrapping for it. A column
                ' that autofits to 120 becomes 80 wide, with long values wrapped onto several
                ' lines.
                For k As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select
                Next
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            ' The progress display is closed before the final tidy-up steps, which run without it.
            EndProgressBar()
            Try
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Adds AutoFilter buttons to the header row through the selected cell A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' Checks columns A to E of row 2. If all five are empty, the whole sheet is
                ' cleared and only "No Records Found" is left in A1. This includes the no-row
                ' branch above, whose "No Record Found" text is replaced here.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 covers every cell of a worksheet in the current Excel grid.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Reached by any unguarded failure, such as adding or selecting the worksheet. It
            ' restores both application flags that were turned off at the start.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
    End Sub
End Class
