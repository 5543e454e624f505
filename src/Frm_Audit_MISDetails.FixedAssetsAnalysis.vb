' Fetches a fixed-assets register from Tally and writes it to a new sheet in the active Excel
' workbook, passing the data through the form's grid first. FixedAssetsAnalysis builds a Tally
' export request and stores it in GlobalVariable1, gets the response text, and parses it as XML.
' It then fills DGV_FixedAssetsAnalysis with one row per asset name, pairing six other value lists
' with the names by position. The grid is copied through the clipboard onto a sheet added after
' the active one, then formatted, trimmed by two columns and checked for emptiness. Most Excel
' steps swallow their own failures, so later steps still run.
Imports System.Data.OleDb
Imports System.Management
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports System.Threading.Thread
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Xml

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The request years come from gReMinVal and gReMaxVal, and the parse fallback reads a file
    ''' under pfFolderPath. A connection failure or an empty response ends the method early with a
    ''' message. Parse errors are rethrown and shown by the outermost catch.
    ''' </summary>
    Public Sub FixedAssetsAnalysis()

        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Rows are cleared so each run starts from an empty grid, because later rows are appended
        ' with Rows.Add and located through RowCount.
        DGV_FixedAssetsAnalysis.Rows.Clear()
        DGV_FixedAssetsAnalysis.DataSource = Nothing

        Dim Responsedata As String

        Dim children5 As XmlNodeList
        Dim child5 As XmlNode
        Dim children6 As XmlNodeList
        Dim child6 As XmlNode
        Dim children7 As XmlNodeList
        Dim child7 As XmlNode
        Dim children8 As XmlNodeList
        Dim child8 As XmlNode
        Dim children9 As XmlNodeList
        Dim child9 As XmlNode
        Dim children10 As XmlNodeList
        Dim child10 As XmlNode
        Dim children11 As XmlNodeList
        Dim child11 As XmlNode

        Try
            Responsedata = Nothing

            GlobalVariable1.RequestXML = Nothing

            Try
                If Me.Rb_TallyGateway.Checked = True Then

                    ' gReMinVal is appended as the year of the 01-Apr start and gReMaxVal as the
                    ' year of the 31-Mar end, so the export covers the span between those two
                    ' years.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNETSA FixedAssetsRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & ControlChars.Quote & "TNETSA FixedAssetsRegister" & ControlChars.Quote & " ISMODIFY=" & ControlChars.Quote & "Yes" & ControlChars.Quote & "><ADD> SET: SVFROMDATE :" & ControlChars.Quote & "01-Apr-" & GlobalVariable1.gReMinVal & ControlChars.Quote & "</ADD><ADD> SET: SVTODATE :" & ControlChars.Quote & "31-Mar-" & GlobalVariable1.gReMaxVal & ControlChars.Quote & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ElseIf Me.Rb_Custom.Checked = True Then

                    ' This branch builds the same request text as the Tally gateway branch. With
                    ' neither radio button checked, RequestXML stays Nothing.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNETSA FixedAssetsRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & ControlChars.Quote & "TNETSA FixedAssetsRegister" & ControlChars.Quote & " ISMODIFY=" & ControlChars.Quote & "Yes" & ControlChars.Quote & "><ADD> SET: SVFROMDATE :" & ControlChars.Quote & "01-Apr-" & GlobalVariable1.gReMinVal & ControlChars.Quote & "</ADD><ADD> SET: SVTODATE :" & ControlChars.Quote & "31-Mar-" & GlobalVariable1.gReMaxVal & ControlChars.Quote & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If


                ' The request text is left in both RequestXML and gReSecFld before
                ' Response_TallyRequest is called, and that call takes no arguments.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML

                Responsedata = Nothing

                Responsedata = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Every '?' character is removed from the response. If the response is
                    ' Nothing, Replace throws, the error is ignored, and Responsedata stays
                    ' Nothing for the empty check below.
                    Responsedata = Responsedata.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace runs here and again after this Try block on the success path,
                    ' and any failure in either call is ignored.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try


            Catch exhttp As Exception
                ' A failure while building or sending the request ends the method here, and screen
                ' updating is turned back on before returning.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + exhttp.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' For a String, = Nothing is also true for an empty string. Both a missing and an
            ' empty response end here, with a message and before any sheet is created.
            If Responsedata = Nothing Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Try
                Dim doc As New XmlDocument

                Try
                    ' The response text is parsed directly first; only a parse failure reaches the
                    ' file fallback below.
                    doc.Load(New StringReader(Responsedata))
                Catch ex As Exception
                    ' If the text does not parse, it is passed to GetNewXMLFile and the document
                    ' is loaded from test_Db.XML under pfFolderPath. A failure there goes to the
                    ' catch below, which passes it on to the message at the end, so no sheet is
                    ' made.
                    GetNewXMLFile(Responsedata)
                    doc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" + "test_Db" + ".XML")
                End Try

                ' The path is absolute from the document root, so it matches at most one node, the
                ' root itself when it is named ENVELOPE. With any other root name the loop body
                ' never runs and the grid stays empty.
                Dim nodes10 As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim FA_Name As String = Nothing
                Dim FA_Name_list As New ArrayList

                Dim FA_Depreciation_Rate As String = Nothing
                Dim FA_Depreciation_Rate_list As New ArrayList

                Dim Opening_Balance As String = Nothing
                Dim Opening_Balance_list As New ArrayList

                Dim Additions As String = Nothing
                Dim Additions_list As New ArrayList

                Dim Closing_Balance As String = Nothing
                Dim Closing_Balance_list As New ArrayList

                Dim Acumulated_Depreciation As String = Nothing
                Dim Acumulated_Depreciation_list As New ArrayList

                Dim Written_Down_Value As String = Nothing
                Dim Written_Down_Value_list As New ArrayList


                For Each parentNode10 As XmlNode In nodes10


                    ' The count of these name nodes decides how many grid rows are added below.
                    ' Each of the six selections that follow collects texts, in document order,
                    ' into its own list.
                    children5 = parentNode10.SelectNodes("TNETSAVCHNAME/TNETSAVCHDISPNAME")
                    For Each child5 In children5
                        Try
                            ' InnerText joins the text of all descendants, so a nested element's
                            ' text would be concatenated into one value.
                            FA_Name = child5.InnerText


                            FA_Name_list.Add(FA_Name)


                        Catch ex As Exception

                        End Try
                    Next child5

                    children6 = parentNode10.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS1")
                    For Each child6 In children6
                        Try
                            FA_Depreciation_Rate = child6.InnerText


                            FA_Depreciation_Rate_list.Add(FA_Depreciation_Rate)


                        Catch ex As Exception

                        End Try
                    Next child6

                    children7 = parentNode10.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS2")
                    For Each child7 In children7
                        Try
                            Opening_Balance = child7.InnerText


                            Opening_Balance_list.Add(Opening_Balance)


                        Catch ex As Exception

                        End Try
                    Next child7

                    ' The grid columns take, in order: 0 the names, 1 TNETSAFARDAYS1, 2
                    ' TNETSAFARDAYS2, 3 TNETSAFAROPBAL, 4 TNETSAFARADDITIONS, 5 TNETSAFARDEPRN and
                    ' 6 TNETSAFARCLBAL.
                    children8 = parentNode10.SelectNodes("TNETSAFAROPBAL")
                    For Each child8 In children8
                        Try
                            Additions = child8.InnerText


                            Additions_list.Add(Additions)


                        Catch ex As Exception

                        End Try
                    Next child8

                    children9 = parentNode10.SelectNodes("TNETSAFARADDITIONS")
                    For Each child9 In children9
                        Try
                            Closing_Balance = child9.InnerText


                            Closing_Balance_list.Add(Closing_Balance)


                        Catch ex As Exception

                        End Try
                    Next child9


                    children10 = parentNode10.SelectNodes("TNETSAFARDEPRN")
                    For Each child10 In children10
                        Try
                            Acumulated_Depreciation = child10.InnerText


                            Acumulated_Depreciation_list.Add(Acumulated_Depreciation)


                        Catch ex As Exception

                        End Try
                    Next child10

                    children11 = parentNode10.SelectNodes("TNETSAFARCLBAL")
                    For Each child11 In children11
                        Try
                            Written_Down_Value = child11.InnerText


                            Written_Down_Value_list.Add(Written_Down_Value)


                        Catch ex As Exception

                        End Try
                    Next child11


                    ' Values are matched to names only by their index in each list, not by their
                    ' parent element. For example, 3 names and 2 TNETSAFARCLBAL values give 3
                    ' rows, and the third row's column 6 is left empty.
                    For d = 0 To children5.Count - 1
                        DGV_FixedAssetsAnalysis.Rows.Add()

                        Try
                            ' RowCount - 1 addresses the row just added. Each cell has its own
                            ' Try, so an index past the end of a shorter list is swallowed and
                            ' only that cell stays blank.
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(0).Value = FA_Name_list(d)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(1).Value = FA_Depreciation_Rate_list(d)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(2).Value = Opening_Balance_list(d)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(3).Value = Additions_list(d)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(4).Value = Closing_Balance_list(d)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(5).Value = Acumulated_Depreciation_list(d)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(6).Value = Written_Down_Value_list(d)
                        Catch ex As Exception

                        End Try


                    Next


                Next parentNode10

            Catch ex As Exception
                ' The progress bar is closed here, and the error is rethrown to the outermost
                ' catch, which shows it as a "Fixed Asset Analysis:" message.
                GlobalVariable1.EndProgressBar()
                Throw
            End Try


            ' GFName is the key passed to ListOfSheetNames to get the suffix of the new sheet's
            ' name.
            GlobalVariable1.GFName = "LL_FixedAssetsAnalysis"

            ' With no rows, a sheet holding only a bold "No Records Found" is created and the
            ' method returns without the formatting below.
            If DGV_FixedAssetsAnalysis.RowCount = 0 Then

                ' The second argument of Worksheets.Add is After, so the new sheet is placed right
                ' after the current active sheet and becomes the active sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim MDB As String = GlobalVariable1.GFName


                Try
                    Dim MDBString As String = GlobalVariable1.ListOfSheetNames(MDB)
                    ' If the name lookup or the rename throws, the catch skips the Return. The
                    ' method then continues into the shared formatting block below with the sheet
                    ' left under its default name.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & MDBString
                    With Globals.ThisAddIn.Application
                        .Range("A1").Select()


                        .ActiveCell.FormulaR1C1 = "No Records Found"
                    End With
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    Return
                Catch



                End Try
            Else

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim MDB1 As String = GlobalVariable1.GFName

                Try
                    Dim MDBString As String = GlobalVariable1.ListOfSheetNames(MDB1)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & MDBString

                Catch

                End Try

                Try
                    GlobalVariable1.Delimiters()

                Catch ex As Exception

                End Try

                ' Row 1 gets the grid's header texts in grid column order, starting at column A.
                For i = 0 To DGV_FixedAssetsAnalysis.Columns.Count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_FixedAssetsAnalysis.Columns(i).HeaderText.ToString

                Next

                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' Headers are left out of the copy because row 1 already holds them.
                    DGV_FixedAssetsAnalysis.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_FixedAssetsAnalysis.SelectAll()


                    ' The UnicodeText form is tab-separated cells with one line per row, and
                    ' Excel's paste splits it back into cells starting at A2.
                    Dim s As String = TryCast(DGV_FixedAssetsAnalysis.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(s, TextDataFormat.UnicodeText)


                    ' The paste range ends at row RowCount + 1 because row 1 holds the headers.
                    ' For example, 10 grid rows fill rows 2 to 11.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_FixedAssetsAnalysis.ColumnCount) & CStr(DGV_FixedAssetsAnalysis.RowCount + 1), misValue).Select()
                    .Paste()
                    ' The clipboard is cleared so the copied grid text does not stay on it after
                    ' the paste.
                    System.Windows.Forms.Clipboard.Clear()
                End With
                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes keeps row 1, the header row, fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Any used column wider than 80 after autofit is capped at 80 and set to wrap its
                ' text, so long values grow the row height instead of the column width.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next
            End If

            Try
                ' These alignments and the Comma style are applied before columns B and C are
                ' deleted, so the formatting moves left along with the remaining columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch exjh As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 puts filter buttons on the header row of the contiguous
                    ' data block.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' Columns B and C are removed after the Hormonise calls, and every column from
                    ' D onward shifts two places left.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Delete
                Catch ex As Exception

                End Try
                Try

                    ' Under late binding a cell holding 0 or an empty string also compares equal
                    ' to Nothing. Because And is used rather than AndAlso, all five cells are read
                    ' every time.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 covers the whole grid of a workbook-format sheet, so every
                        ' remaining value is cleared before the message is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            ' Alerts are turned off so the sheet Delete below does not stop for a confirmation
            ' prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' VariantType.Empty has the value 0, so this test holds for an empty A1. Any
                ' exception in the test or the delete is swallowed, and the sheet is kept.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Fixed Asset Analysis: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Return
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' Row 1 is centred again because the later column formatting and deletion come
                ' after its first centring.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            ' This is the normal end of the method. Screen updating is left as it was set above.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception

            ' This catch also receives the errors rethrown from the XML parsing block. It shows
            ' the message and restores screen updating before returning.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Fixed Asset Analysis: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()

        End Try

    End Sub
End Class
