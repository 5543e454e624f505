' Fetches a fixed-asset register from Tally through its XML export request, lists it in the form's
' Dgv_Display grid and then copies that grid onto a new, formatted Excel worksheet. The request
' text goes through GlobalVariable1, whose Response_TallyRequest returns the reply string. The
' reply is parsed into seven parallel lists that fill grid rows by index. The grid reaches the
' sheet through the clipboard, below a header row built from the grid's column headers. Screen
' updating is off during the run and is turned back on at each Exit Sub and at the normal end, and
' activity logging runs unless TCAAT_Rerun_Status is "Yes".
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Timer = System.Windows.Forms.Timer

Partial Public Class Frm_FixedAssets
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in a fixed order: check the dates, request and parse the register, fill the grid, log
    ''' the activity, build the sheet, format it, and finally remove it again if it turned out
    ''' empty.
    ''' </summary>
    Public Sub FixedAssets()

        ' Turned off so the many Select calls below do not repaint Excel; each path that leaves
        ' early sets it back to True before exiting.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Comparing .Date drops the time of day, so equal start and end days pass. Any exception
        ' in this check is ignored and the run goes on.
        Try

            ' If to indicate if selected date in calendar in Start Period is beyond the End date
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then

                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            Dim ResponseStr As String = Nothing

            GlobalVariable1.RequestXML = Nothing
            Try
                ' Asks Tally to export the report with ID "TNETSA FixedAssetsRegister" in XML; the
                ' request carries no period values, so the date pickers only gate the run here.
                GlobalVariable1.RequestXML = "<ENVELOPE>" & _
               "<HEADER> " & _
                   "<VERSION>1</VERSION>" & _
                   "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                   "<TYPE>DATA</TYPE>" & _
                   "<ID>TNETSA FixedAssetsRegister</ID>" & _
               "</HEADER>" & _
                "<BODY>" & _
                "<DESC>" & _
                "<STATICVARIABLES>" & _
                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                "</STATICVARIABLES>" & _
                "</DESC>" & _
                "</BODY>" & _
                "</ENVELOPE>"
                ' The request is also kept in gReSecFld, which is later copied into ALgReSecFld
                ' for the activity log.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML

                ResponseStr = Nothing

                ' No argument is passed; the request set on GlobalVariable1 just above is the only
                ' input prepared for this call.
                ResponseStr = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every "?" from the reply before parsing. If the reply is Nothing,
                    ' Replace throws, the error is swallowed and Nothing reaches the check further
                    ' down.
                    ResponseStr = ResponseStr.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' Any failure while building the request or calling Tally ends the run here with a
                ' connection message.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' For a String, = Nothing is True for both Nothing and "", so an empty reply also
            ' stops the run.
            If ResponseStr = Nothing Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: No response received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Try
                Dim ResponseXmlDoc As XmlDocument = New XmlDocument()
                Try
                    ResponseXmlDoc.Load(New StringReader(ResponseStr))
                Catch ex As Exception
                    ' A response that fails to parse from memory is retried from the file at
                    ' pfFolderPath\PRISAREX\T_CAAT\test_Db.XML once GetNewXMLFile has run. If that
                    ' load also throws, the catch below runs, reports the error and ends the run
                    ' without building the sheet.
                    GetNewXMLFile(ResponseStr)
                    ResponseXmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path "/ENVELOPE" can match only the document element, and only when
                ' it is named ENVELOPE. Otherwise the loop never runs, the grid stays empty and
                ' the no-records branch follows.
                Dim ResponseXmlNodeList As XmlNodeList = ResponseXmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim assetBookName As String = Nothing
                ' The seven lists act as parallel columns: entry i of each list is meant for grid
                ' row i.
                Dim Asset_Book As New ArrayList
                Dim assetClassName As String = Nothing
                Dim Asset_Class As New ArrayList
                Dim assetGroupName As String = Nothing
                Dim Asset_Group As New ArrayList
                Dim AssetOpBal As String = Nothing
                Dim Asset_Op_Bal As New ArrayList
                Dim AssetAddition As String = Nothing
                Dim Asset_Addition As New ArrayList
                Dim AssetDepreciation As String = Nothing
                Dim Asset_Depreciation As New ArrayList
                Dim AssetClosingBal As String = Nothing
                Dim Asset_Closing_Bal As New ArrayList

                For Each node As XmlNode In ResponseXmlNodeList

                    ' Each path is relative to the ENVELOPE node. Class and group both come from
                    ' children of TNETSAFARDAYS, while balances, additions and depreciation come
                    ' from direct children.
                    Dim ChildNode1 As XmlNodeList = node.SelectNodes("TNETSAVCHNAME/TNETSAVCHDISPNAME")
                    For Each Child1 As XmlNode In ChildNode1
                        Try
                            assetBookName = Child1.InnerText
                            Asset_Book.Add(assetBookName)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim ChildNode2 As XmlNodeList = node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS1")
                    For Each Child2 As XmlNode In ChildNode2
                        Try
                            assetClassName = Child2.InnerText
                            Asset_Class.Add(assetClassName)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim ChildNode3 As XmlNodeList = node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS2")
                    For Each Child3 As XmlNode In ChildNode3
                        Try
                            assetGroupName = Child3.InnerText
                            Asset_Group.Add(assetGroupName)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim ChildNode4 As XmlNodeList = node.SelectNodes("TNETSAFAROPBAL")
                    For Each Child4 As XmlNode In ChildNode4
                        Try
                            AssetOpBal = Child4.InnerText
                            Asset_Op_Bal.Add(AssetOpBal)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim ChildNode6 As XmlNodeList = node.SelectNodes("TNETSAFARADDITIONS")

                    For Each Child6 As XmlNode In ChildNode6
                        Try
                            AssetAddition = Child6.InnerText
                            Asset_Addition.Add(AssetAddition)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim ChildNode7 As XmlNodeList = node.SelectNodes("TNETSAFARDEPRN")

                    For Each Child7 As XmlNode In ChildNode7
                        Try
                            AssetDepreciation = Child7.InnerText
                            Asset_Depreciation.Add(AssetDepreciation)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim ChildNode8 As XmlNodeList = node.SelectNodes("TNETSAFARCLBAL")

                    For Each Child8 As XmlNode In ChildNode8
                        Try
                            AssetClosingBal = Child8.InnerText
                            Asset_Closing_Bal.Add(AssetClosingBal)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The row count comes from the number of book names alone. If another list is
                    ' shorter, indexing past its end throws, the catch swallows it and that cell
                    ' stays blank. For example, with 3 names and 2 opening balances, row 3 has no
                    ' opening balance; extra entries in longer lists are ignored.
                    For i As Integer = 0 To ChildNode1.Count - 1
                        Dgv_Display.Rows.Add()

                        Try
                            ' RowCount - 1 points at the row just added by Rows.Add.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = Asset_Book(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Asset_Class(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = Asset_Group(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = Asset_Op_Bal(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = Asset_Addition(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = Asset_Depreciation(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = Asset_Closing_Bal(i)
                        Catch ex As Exception
                        End Try

                    Next


                Next

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' GFName serves as the base sheet name, the function name written to the activity log,
            ' and the sheet name used by the Delete call near the end.
            GFName = "FixedAssets"

            Try

                ' On a rerun, the company lookup and the activity-log entry are skipped.
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ' These log fields must be filled before TCAAT_AddTo_Table(1) reads them. If
                    ' reading the workbook or sheet name fails, that field keeps whatever value it
                    ' held before.
                    ALgReActualFuncName = GFName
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


                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try

            ' "= Nothing" compares RowCount with 0, and Or-ing the Boolean result with 0 leaves it
            ' unchanged, so this branch runs only when the grid has no rows.
            If (Dgv_Display.RowCount = Nothing Or 0) Then
                Dim WorkSht As Object
                ' The new sheet is inserted after the active sheet and becomes active, so every
                ' later ActiveSheet reference means this sheet.
                WorkSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                Dim ShtName As String
                Dim FinalName As String
                ShtName = GlobalVariable1.GFName

                Try
                    FinalName = ListOfSheetNames(ShtName) 'returns sheetname
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FinalName

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' If anything in this Try throws, the catch does nothing and execution falls
                    ' through to the shared formatting and empty-sheet checks below.
                    Exit Sub
                Catch ex As Exception
                End Try
            Else

                Dim WorkSht As Object
                WorkSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                Dim ShtName As String
                Dim FinalName As String
                ShtName = GlobalVariable1.GFName

                Try
                    FinalName = ListOfSheetNames(ShtName) 'returns sheetname
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FinalName
                Catch ex As Exception
                End Try


                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try

                Dim iColIndex As Integer = 0

                For iColIndex = 0 To Dgv_Display.Columns.Count - 1
                    ' Excel cells are 1-based, so grid column 0 goes to column 1 of row 1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColIndex + 1) = Dgv_Display.Columns(iColIndex).HeaderText.ToString()
                Next
                Dim wksheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim aVariable1 As Object = System.Reflection.Missing.Value

                With wksheet
                    .Range("A1", aVariable1).EntireRow.Font.Bold = True
                End With

                ' DATAGRIDVIEW TO EXCEL
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' EnableWithoutHeaderText leaves out header text, so the clipboard holds only data
                ' lines, one per grid row with tab-separated cells. SetText then replaces whatever
                ' the user had on the clipboard.
                Dgv_Display.SelectAll()
                Dim result = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)

                With wksheet
                    ' The target starts at row 2, below the headers, and ends at row RowCount + 1.
                    ' For example, 4 grid rows fill rows 2 to 5.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, aVariable1).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(wksheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33    'color for sheet name
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, FreezePanes keeps row 1, the header, in view while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                'Center the Heading
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Each used column wider than 80 is capped at 80 and set to wrap text. The loop
                ' selects each column to read its width, then reselects that column's header cell.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If

            Try
                ' Columns A and B are left-aligned; C to G, which hold amounts, are right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select() '' This Range should change Accordingly
                ' Selecting entire columns applies the alignment to row 1 as well. That is why the
                ' header row is centred again further down.
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:G2").Select() '' This Range should change Accordingly
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                Try

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 adds filter buttons to the header of the data region around
                    ' A1.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try '27-04-18  for Closing Underscores in column names
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try

                    ' When the first five cells of row 2 are all empty, the paste is treated as
                    ' having produced no data. The whole sheet is then cleared, and only "No
                    ' Records Found" is left in A1.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then


                        ' A1:XFD1048576 covers the full grid of an .xlsx worksheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Catch ex As Exception
            End Try
            ' Alerts are off so that the Delete below removes the sheet without Excel asking for
            ' confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                ' An empty A1 reads as Nothing, which compares equal to VariantType.Empty. When
                ' that happens, the sheet is deleted and a message is shown, but the code after
                ' this Try still runs.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then

                    ' The sheet is looked up by GFName, "FixedAssets", not by the name that
                    ' ListOfSheetNames returned. If the lookup fails, the catch swallows the
                    ' error.
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    GlobalVariable1.EndProgressBar()
                    System.Windows.Forms.MessageBox.Show("Fixed Asset Analysis: No Records Found", "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' Centres row 1 again, because the column-wide alignment above also changed the
                ' header cells.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            GlobalVariable1.EndProgressBar()

            Try

                ' Grid cells 3 to 6 (opening balance, additions, depreciation, closing balance)
                ' were pasted into columns D to G. These columns get Excel's Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:G").EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            GlobalVariable1.EndProgressBar()
            ' Restores the alerts and screen updating that were turned off above.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' Catches any failure that the inner Try blocks did not swallow: it stops the progress
            ' bar, reports the message and turns screen updating back on.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Fixed Asset Analysis: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        End Try

    End Sub
End Class
