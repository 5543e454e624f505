' Builds an XML export request covering one April-to-March year, sends it through
' Response_TallyRequest and cleans the reply text. It parses the reply, then fills Dgv_Display
' with one row per particulars node, putting each balance into a debit or credit column by its
' sign. The grid is then pasted through the clipboard into a new worksheet after the active one,
' which is formatted and has its minus signs removed. The grid must be filled before the sheet is
' built, because the empty-grid check and the paste range both depend on its row and column
' counts. Shared state is read and written along the way: RequestXML, gReSecFld, GFName,
' TCAAT_Rerun_Status and the activity-log fields.
Imports System
Imports System.Data
Imports System.Xml
Imports System.Drawing.Color
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO

Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_PendingAdvances
    Inherits System.Windows.Forms.Form

    Public Sub PendingAdvances1()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim sPendAdvEndYear As String
            sPendAdvEndYear = Nothing

            ' The end year is the start year plus one, so a start year Y yields a period from
            ' 01-Apr-Y to 31-Mar-(Y+1) in the request below.
            sPendAdvEndYear = PendAdvStartYear + 1

            Try

                ' Only the order of the two pickers is checked; the request itself uses the year
                ' values, not these dates. If the order is wrong the method returns before any
                ' request is sent.
                If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                    MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If

            Catch ex As Exception

            End Try

            Dim ResponseXML As String
            ResponseXML = Nothing


            RequestXML = Nothing

            Try
                ' Doubled quotes inside the literals produce real quote characters, so each ADD
                ' line reads SET: SVFROMDATE :"01-Apr-Y". The request asks for the named report
                ' with explode on, XML output, and its from and to dates overridden by these two
                ' SET lines.
                RequestXML = "<ENVELOPE>" & _
                              "<HEADER>" & _
                               " <VERSION>1</VERSION>" & _
                               "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                               "<TYPE>DATA</TYPE>" & _
                               "<ID>TNetSA Pending Advances</ID>" & _
                              "</HEADER>" & _
                              "<BODY>" & _
                               "<DESC>" & _
                                "<STATICVARIABLES>" & _
                                 "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                "</STATICVARIABLES>" & _
                                "<TDL>" & _
                                 "<TDLMESSAGE>" & _
                                 "<REPORT NAME=""TNetSA Pending Advances"" ISMODIFY=""Yes"">" & _
                                  "<ADD>" & " SET: SVFROMDATE :""01-Apr-" & PendAdvStartYear & """</ADD>" & _
                                 "<ADD>" & " SET: SVTODATE :""31-Mar-" & sPendAdvEndYear & """</ADD>" & _
                                  "</REPORT>" & _
                                  "</TDLMESSAGE>" & _
                                "</TDL>" & _
                               "</DESC>" & _
                              "</BODY>" & _
                             "</ENVELOPE>"

                ' The request text is kept in gReSecFld, which is later copied into ALgReSecFld
                ' for the activity log entry.
                gReSecFld = RequestXML

                ResponseXML = Nothing

                ' RequestXML is assigned before this call, and the call itself takes no argument.
                ResponseXML = Response_TallyRequest()



                Try
                    ' Removes every question mark from the reply. If the reply is Nothing, Replace
                    ' throws and the empty catch leaves it Nothing, and that case is handled
                    ' below.
                    ResponseXML = ResponseXML.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failure while building or sending the request restores screen updating, shows
                ' the message and ends the run without touching any sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub

            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB a string compared with = Nothing is true for both Nothing and an empty string,
            ' so an empty reply also ends the run here.
            If ResponseXML = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

#Region "Remove Invalid Characters"

            ' The encoded CR/LF and &quot; entities must be removed before the XML is loaded.
            ' After loading they would be decoded into real line breaks and quotes inside the cell
            ' text. &quot; is dropped, not turned into a quote.
            Try
                Dim input As String
                input = ResponseXML
                '' Compile the regular expression.
                Dim r As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                '' Remove matched character sequence from the string.
                Dim result As String
                ' For example "A&#13;&#10;B" becomes "AB". The alternatives are tried left to
                ' right, so a CR/LF pair is removed as one match before the single forms are
                ' tried.
                result = r.Replace(input, "")
                ResponseXML = result

            Catch ex As Exception

            End Try

#End Region

            Try

                Dim xd As XmlDocument = New XmlDocument()

                Try

                    ' The cleaned text is parsed straight from memory; the file fallback below
                    ' runs only when this throws.
                    xd.Load(New StringReader(ResponseXML))

                Catch xx As Exception
                    ' If the text does not parse, GetNewXMLFile is given the response and the
                    ' document is loaded from the fixed test_Db.XML path. If that load also fails,
                    ' the outer catch ends the progress bar, shows the error and ends the run.
                    GetNewXMLFile(ResponseXML)
                    xd.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                ' Each list below collects the InnerText of one kind of node in document order.
                ' Rows are later built by matching list entries at the same index, so the n-th
                ' particular is paired with the n-th opening balance, credit, debit and closing
                ' balance.
                Dim ParticularList As String
                ParticularList = Nothing
                Dim ParticularArray_List As New System.Collections.ArrayList
                Dim OPBalList As String
                OPBalList = Nothing
                Dim OPBalArray_List As String
                OPBalArray_List = Nothing
                Dim DrEntityList As String
                DrEntityList = Nothing
                Dim CrEntityList As String
                CrEntityList = Nothing

                Dim OPBal_CrArray_List As New System.Collections.ArrayList
                Dim OPBal_DrArray_List As New System.Collections.ArrayList
                Dim EntityCR_List As New System.Collections.ArrayList
                Dim EntityDR_List As New System.Collections.ArrayList


                Dim CLBalList As String
                CLBalList = Nothing
                Dim CLBal_CRArray_List As New System.Collections.ArrayList
                Dim CLBal_DRArray_List As New System.Collections.ArrayList

                Dim EntityCR_1List As String
                EntityCR_1List = Nothing

                Dim EntityCR_Final_List As New System.Collections.ArrayList
                Dim EntityDR_1List As String
                EntityDR_1List = Nothing

                Dim EntityDR_Final_List As New System.Collections.ArrayList

                ' An absolute path from the root matches the document element only when it is
                ' named ENVELOPE, so this loop runs once or not at all.
                Dim CompNode As XmlNodeList = xd.DocumentElement.SelectNodes("/ENVELOPE")
                For Each CmpInfo As XmlNode In CompNode

                    ' Only direct children of ENVELOPE are matched. Each particulars node adds one
                    ' entry and, later, one grid row.
                    Dim StkitemNameNode As XmlNodeList = CmpInfo.SelectNodes("TNETSAPENDINGADVANCEPARTICULARS")
                    For Each StkitemName As XmlNode In StkitemNameNode
                        Try
                            ParticularList = StkitemName.InnerText

                            ParticularArray_List.Add(ParticularList)

                        Catch ex As Exception

                        End Try
                    Next
                    Dim i As Integer
                    Dim j As Integer

                    i = 0
                    j = 0
                    ' Opening balances of both signs go into this single list; they are split into
                    ' columns later by whether the text contains a minus sign.
                    Dim OPBalNode As XmlNodeList = CmpInfo.SelectNodes("TNETSAPENDINGADVANCEOPBAL")
                    For Each StkitemQty As XmlNode In OPBalNode
                        Try
                            OPBalList = StkitemQty.InnerText

                            OPBal_CrArray_List.Add(OPBalList)

                        Catch ex As Exception

                        End Try
                    Next
                    ' Text from the CREDIT nodes under TRANSACTIONS loses every hyphen, so
                    ' "-1500.00" is stored as "1500.00". The values are placed in grid cell 3
                    ' without regard to sign.
                    Dim DrListNode As XmlNodeList = CmpInfo.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCECREDIT")
                    For Each StkitemDRName As XmlNode In DrListNode
                        Try

                            CrEntityList = StkitemDRName.InnerText
                            CrEntityList = CrEntityList.Replace("-", "")

                            EntityCR_Final_List.Add(CrEntityList)
                        Catch ex As Exception

                        End Try
                    Next

                    ' DEBIT node values are stripped of hyphens in the same way and placed in grid
                    ' cell 4.
                    Dim CrListNode As XmlNodeList = CmpInfo.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCEDEBIT")
                    For Each StkitemCRName As XmlNode In CrListNode
                        Try

                            DrEntityList = StkitemCRName.InnerText
                            DrEntityList = DrEntityList.Replace("-", "")

                            EntityDR_Final_List.Add(DrEntityList)    ''One column 
                        Catch ex As Exception

                        End Try
                    Next


                    ' Closing balances, like opening balances, keep their minus sign so that the
                    ' row loop can choose a column from it.
                    Dim CLBalNode As XmlNodeList = CmpInfo.SelectNodes("TNETSAPENDINGADVANCECLBAL")
                    For Each CLBal As XmlNode In CLBalNode
                        Try
                            CLBalList = CLBal.InnerText
                            CLBal_DRArray_List.Add(CLBalList)
                        Catch ex As Exception

                        End Try
                    Next
                    ' The number of rows comes from the particulars count alone. When another list
                    ' is shorter, indexing it throws, the empty catch swallows the error, and that
                    ' cell stays blank while the row is still added.
                    For j = 0 To StkitemNameNode.Count - 1
                        Dgv_Display.Rows.Add()

                        Try
                            ' Each cell write reads the last row of the grid, which is the one
                            ' just added on the line above.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ParticularArray_List(j)
                        Catch ex As Exception

                        End Try

                        Try
                            ' A signed opening balance such as "-2500.00" goes to cell 1 and an
                            ' unsigned one to cell 2. Cell 1 becomes sheet column B, where the
                            ' minus sign is later removed, so the column, not the sign, shows the
                            ' side.
                            If OPBal_CrArray_List(j).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OPBal_CrArray_List(j)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = OPBal_CrArray_List(j)
                            End If
                        Catch ex As Exception

                        End Try


                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = EntityCR_Final_List(j)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = EntityDR_Final_List(j)
                        Catch ex As Exception

                        End Try


                        Try
                            ' The closing balance is split the same way into cell 5 (sheet column
                            ' F, minus later removed) or cell 6.
                            If CLBal_DRArray_List(j).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = CLBal_DRArray_List(j)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = CLBal_DRArray_List(j)
                            End If
                        Catch ex As Exception

                        End Try

                    Next

                Next
                GFName = "PendingAdvances_Custom"
                Try
                    ' On a rerun no activity log entry is written; otherwise the company name and
                    ' the current workbook and sheet details are gathered and passed to
                    ' TCAAT_AddTo_Table(1).
                    If TCAAT_Rerun_Status = "Yes" Then
                        Exit Try
                    Else
                        Try

                            GetCompanyName()

                        Catch ex As Exception

                        End Try

                        ALgReActualFuncName = GFName

                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ' Each workbook and sheet name is read in its own Try. If there is no
                            ' active workbook, that field keeps whatever value it held before, and
                            ' logging still goes ahead.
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

            Catch ex As Exception
                ' Reached when the fallback file load fails or parsing throws. The run ends before
                ' any sheet is created.
                EndProgressBar()
                MessageBox.Show("Pending Advances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            GFName = "PendingAdvances_Custom"
            Dim Sht As Object

            ' An empty grid still produces a new sheet after the active one. Worksheets.Add makes
            ' the new sheet active, which is why ActiveSheet is renamed right after.
            If Dgv_Display.RowCount = 0 Then

                Sht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Stock_SheetName As String
                Dim gsheetname As String
                Stock_SheetName = GFName
                Try

                    ' ListOfSheetNames is given the base name PendingAdvances_Custom, and the
                    ' sheet takes the name it returns.
                    gsheetname = ListOfSheetNames(Stock_SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = gsheetname

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    ' The method returns here, so the formatting steps below run only for a sheet
                    ' that holds data.
                    Exit Sub

                Catch ex As Exception

                End Try

            Else

                Sht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim Stock_SheetName As String
                Dim gsheetname As String
                Stock_SheetName = GFName
                Try
                    gsheetname = ListOfSheetNames(Stock_SheetName)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = gsheetname
                Catch ex As Exception

                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 gets the grid's column header texts, one per column in grid order, so grid
                ' cell n lands in sheet column n+1.
                For i As Integer = 0 To Dgv_Display.Columns.Count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString

                Next

                Dim app As Object
                app = Globals.ThisAddIn.Application.ActiveSheet

                Dim xlCells As Object

                xlCells = app.Range("A1", Type.Missing)
                xlCells.EntireRow.Font.Bold = True

                Dim fullData As String
                Dim fullPasteRange As String


                ' Header text is left out of the copy because row 1 is already filled.
                ' GetClipboardContent then yields the selected cells as tab-separated text lines
                ' that Excel splits into cells on paste.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                Dgv_Display.SelectAll()
                'copy to the clipboard
                fullData = TryCast(Dgv_Display.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                ' The grid text replaces whatever is on the system clipboard, and the clipboard is
                ' cleared again after the paste.
                Clipboard.SetText(fullData, TextDataFormat.UnicodeText)
                'select the range
                fullPasteRange = "A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & CStr(Dgv_Display.RowCount + 1)
                'paste
                app.Range(fullPasteRange, Type.Missing).Select()
                app.Paste()
                Clipboard.Clear()

                releaseObject1(app)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes the window above that row, so
                ' the header row stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Dim ik As Object

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                'Autofit the Used Range
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' After the autofit, any used column wider than 80 is capped at 80 and set to wrap
                ' text, so long particulars wrap instead of stretching the sheet.
                For ik = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ik + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ik + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ik + 1).select()
                Next

            End If
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Column A (particulars) is aligned left, and the amount columns B to E are
                ' aligned right.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' The Comma number style is applied to columns B through G, which hold all the
                ' balance and transaction amounts.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            ' Alerts are turned off so that Excel shows no prompt during the three replacements.
            ' Removing "-" from B, D and F drops the sign from the debit-side opening balances and
            ' closing balances; for example "-2500.00" in B becomes 2500.00.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' The AutoFilter is applied to the region around A1, so the header row gets the
                ' filter drop-downs.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()

                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try

                ' If row 2 has nothing in columns A through E, the whole sheet is cleared and only
                ' "No Records Found" is left. Data in F or G alone does not stop the clearing.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' The header row is centred again after the earlier left alignments and
                ' HormoniseColName, so the column titles end up centred.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            EndProgressBar()

        Catch ex As Exception
            ' Any error not caught by an inner handler ends the progress bar, shows the message
            ' and restores screen updating.
            EndProgressBar()
            MessageBox.Show("Pending Advances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()

        End Try


    End Sub

End Class
