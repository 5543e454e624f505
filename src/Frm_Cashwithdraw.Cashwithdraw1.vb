' Builds a cash withdrawal and bank deposit summary for one financial year by sending an XML
' export request to the accounting server, then fills the form's grid from the reply and copies it
' onto a new Excel worksheet. Cashwithdraw1 runs as one pass: it checks the dates, sends the
' request and parses the reply into Dgv_Display, writes an activity-log entry unless this is a
' rerun, and then pastes and formats the grid. It relies on shared state in GlobalVariable1
' (RequestXML, the gRe fields, the progress bar), on CashStartYear and on GFName, which prefixes
' error messages. Excel screen updating and alerts are switched off during the run and turned back
' on in the outer Finally block, which also runs on every early Exit Sub.
Imports System.Xml
Imports System.IO
Imports System.Xml.XPath

Partial Public Class Frm_Cashwithdraw
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shows messages, progress and the result in the active workbook and returns nothing; every
    ''' failure ends in a message box or an Exit Sub instead of reaching the caller.
    ''' </summary>
    Sub Cashwithdraw1()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                ' The picker dates only gate the run. The period in the request comes from
                ' CashStartYear, so a start date later than the end date stops the run before
                ' anything is sent.
                If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                    MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            Try
                GFName = "Tally_CashWithdrawls"
                Call GlobalVariable1.STartProgressBar()
                Dim StrStringValue As String = Nothing
                GlobalVariable1.RequestXML = Nothing
                Dim EndYear As String = Nothing
                ' The year is added as a number and stored as text, so a CashStartYear of 2023
                ' gives the period 01-Apr-2023 to 31-Mar-2024.
                EndYear = CashStartYear + 1

                Try
                    ' Asks the server to export the named report as XML and changes only its from
                    ' and to dates, so one call covers one April-to-March year.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                                "<HEADER>" & _
    " <VERSION>1</VERSION>" & _
    "<TALLYREQUEST>Export</TALLYREQUEST>" & _
    "<TYPE>DATA</TYPE>" & _
    "<ID>TNetSA CashWithDrawDepositstoBank</ID>" & _
  "</HEADER>" & _
        "<BODY>" & _
                    "<DESC>" & _
                        "<STATICVARIABLES>" & _
                           "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                             "</STATICVARIABLES>" & _
                              "<TDL>" & _
                                "<TDLMESSAGE>" & _
                                           "<REPORT NAME=""TNetSA CashWithDrawDepositstoBank"" ISMODIFY=""Yes"">" & _
                                         "<ADD> SET: SVFROMDATE :""01-Apr-" & CashStartYear & """</ADD>" & _
                                               "<ADD> SET: SVTODATE :""31-Mar-" & EndYear & """</ADD>" & _
                             "</REPORT>" & _
                             "</TDLMESSAGE>" & _
                              "</TDL>" & _
                         "</DESC>" & _
                         "</BODY>" & _
                         "</ENVELOPE>"


                    ' The request text is kept in gReSecFld because the activity log later copies
                    ' it into ALgReSecFld.
                    gReSecFld = GlobalVariable1.RequestXML
                    StrStringValue = Nothing
                    StrStringValue = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Strips every question mark from the reply before parsing; the Try
                        ' absorbs the exception thrown when the reply is Nothing.
                        StrStringValue = StrStringValue.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        Call GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    Call GlobalVariable1.EndProgressBar()
                    ' Any exception while building or sending the request is reported as a
                    ' connection error, and the sheet is left untouched.
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' In VB, comparing a string with Nothing is also true for an empty string, so both
                ' an empty and a null reply end the run quietly with only the progress bar closed.
                If StrStringValue = Nothing Then
                    Call GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim xmldoc As New XmlDocument

                    Try
                        ' Parses the reply in memory first. If that throws, the reply is passed to
                        ' GetNewXMLFile and the file under pfFolderPath is loaded instead, and a
                        ' failure there falls to the catch below.
                        xmldoc.Load(New StringReader(StrStringValue))
                    Catch ex As Exception
                        Call GetNewXMLFile(StrStringValue)
                        xmldoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try

                    ' The path is absolute from the root, so this loop runs once for an ENVELOPE
                    ' root and not at all for any other root element.
                    Dim xmlnode As XmlNodeList = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                    For Each Nodes As XmlNode In xmlnode


                        ' The three element lists are read as parallel columns, and the nth
                        ' particulars, nth total amount and nth voucher total form one grid row.
                        Dim As1 As XmlNodeList = Nodes.SelectNodes("TNETSACDBAUDITPARTICULARS")
                        Dim VAr1 As String = Nothing
                        Dim al1 As New ArrayList

                        For Each Node As XmlNode In As1
                            Try
                                VAr1 = Node.InnerText
                                al1.Add(VAr1)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim As3 As XmlNodeList = Nodes.SelectNodes("TNETSACDBAUDITTOTALAMT")
                        Dim VAr3 As String = Nothing
                        Dim al3 As New ArrayList
                        For Each Node As XmlNode In As3
                            Try
                                VAr3 = Node.InnerText
                                al3.Add(VAr3)
                            Catch ex As Exception
                            End Try
                        Next
                        Dim As4 As XmlNodeList = Nodes.SelectNodes("TNETSACDBAUDITTOTALVCH")
                        Dim VAr4 As String = Nothing
                        Dim al4 As New ArrayList
                        For Each Node As XmlNode In As4
                            Try
                                VAr4 = Node.InnerText
                                al4.Add(VAr4)
                            Catch ex As Exception
                            End Try
                        Next

                        ' The row count follows the particulars list alone. With 3 particulars and
                        ' 2 amounts, al3(2) throws, the exception is swallowed and the third row's
                        ' amount cell stays blank.
                        For j As Integer = 0 To As1.Count - 1
                            Dgv_Display.Rows.Add()
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = al1(j)
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = al3(j)
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = al4(j)
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                Catch ex As Exception
                    Call GlobalVariable1.EndProgressBar()
                    MessageBox.Show(GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            Catch ex As Exception
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' GFName is also set at the start of the run, so messages shown before this point
            ' are prefixed with this report's name.
            GFName = "Tally_CashWithdrawls"

            Try
                ' A rerun does not add a second activity-log entry; any other status records the
                ' report name, the request fields and the active workbook details, then calls
                ' TCAAT_AddTo_Table.
                If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then

                Else
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.ALgReActualFuncName = GFName
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
                    Try
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try
            ' An empty grid gets a message and no worksheet, so no blank sheet is added to the
            ' workbook.
            If Dgv_Display.RowCount = 0 Then
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' Excel makes the newly added sheet the active one, so every later ActiveSheet
                ' reference here points at this new sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim FileName As String = GFName
                Try
                    ' The sheet name comes from listofsheetNames. If that call or the rename
                    ' throws, the sheet keeps Excel's default name.
                    Dim ListofsheetName As String = listofsheetNames(FileName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListofsheetName
                Catch
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 holds the grid's column headers, and the data is pasted from row 2 down.
                For abc = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, abc + 1) = Dgv_Display.Columns(abc).HeaderText.ToString()
                Next
                Dim Dots As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missing As Object = System.Reflection.Missing.Value

                Dots.Range("A1").EntireRow.Font.Bold = True

                Dim data As String
                ' Copying without header text keeps the clipboard to data rows only, as
                ' tab-separated Unicode text, which Excel splits into cells when it is pasted.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                data = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(data, TextDataFormat.UnicodeText)
                ' The target range matches the grid's size. For 3 columns and 10 rows it is
                ' A2:C11, since row 1 holds the headers.
                Dots.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                Dots.Paste()
                ' The user's clipboard is cleared after the paste, so whatever it held before the
                ' run is gone.
                Clipboard.Clear()
                Call releaseObject1(Dots)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Freezing with row 2 selected keeps the header row visible while the data
                ' scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Caps each used column at 80 characters wide and turns on wrapping for the capped
                ' columns, so long particulars wrap instead of making the sheet very wide.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
                Next
            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Text in column A stays left-aligned, and B to E are right-aligned as figures.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                ' Columns B and C hold the total amount and voucher total from the grid, and the
                ' Comma style adds thousands separators to both.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' These shared helpers run after all formatting is done, so any renaming they
                ' apply is the last change made to the sheet.
                Call GlobalVariable1.HormoniseColName()
                Call GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' If row 2 is blank in columns A to E, the whole sheet is cleared and replaced
                ' with a single "No Records Found" cell. An empty cell or an empty string compares
                ' equal to Nothing here.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception
            End Try



            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' Whatever was set just above, the run ends with alerts and screen updating back on,
            ' before the progress bar closes.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Call GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' An unexpected error ends the run with a message prefixed by GFName, and the Finally
            ' block below still restores the Excel settings.
            Call GlobalVariable1.EndProgressBar()
            MessageBox.Show(GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Call GlobalVariable1.EndProgressBar()
            Exit Sub
        Finally
            ' Finally also runs after each early Exit Sub, including the date check and the
            ' empty-reply exit, so Excel is never left with screen updating off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
