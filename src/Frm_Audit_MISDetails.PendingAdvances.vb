' Fetches a pending-advances report from the accounting gateway as XML, shows it in the
' DGV_PendingAdvances grid, and copies the grid onto a new formatted worksheet in the active
' workbook. PendingAdvances builds a request envelope, gets the response from
' Response_TallyRequest, strips encoded characters, and parses it with XmlDocument. Each field of
' the report comes as its own flat run of sibling elements, so the method gathers each run into a
' separate ArrayList and joins them back by position into grid rows. The grid is then copied to
' the sheet through the clipboard, and minus signs are removed from the columns whose position
' already shows the debit or credit side.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects gReMinVal and gReMaxVal to hold the report's start and end years. Any failure that
    ''' escapes the inner handlers reaches the outer Catch, which ends the progress bar and shows
    ''' the error message.
    ''' </summary>
    Public Sub PendingAdvances()
        Dim i As Integer
        ' Removes the previous run's rows so that RowCount, which later decides between the data
        ' sheet and the "No Records Found" sheet, counts only this run's data.
        DGV_PendingAdvances.Rows.Clear()
        DGV_PendingAdvances.DataSource = Nothing
        Try
            ' Screen redrawing is off while the sheet is built; the error paths turn it back on
            ' before showing a message box.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            '----------2023-07-06
            Dim XmlData As String = Nothing
            RequestXML = Nothing 'Initialize Variables
            Try
                'Header with the XML Sending Code..2023-08-03 **********************
                If (Rb_TallyGateway.Checked = True) Then
                    ' Builds an export request for the "TNetSA Pending Advances" report in XML
                    ' format. The inline TDL block modifies that report so its from and to date
                    ' variables cover 1 April of year gReMinVal through 31 March of year
                    ' gReMaxVal. When gReMaxVal is one more than gReMinVal, this is a single
                    ' April-to-March year. The years are joined into the text as they are, so they
                    ' must already be plain year strings.
                    RequestXML = "<ENVELOPE>" &
                    "<HEADER> " &
                    "<VERSION>1</VERSION>" &
                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                    "<TYPE>DATA</TYPE>" &
                    "<ID>TNetSA Pending Advances</ID>" &
                    "</HEADER>" &
                    "<BODY>" &
                    "<DESC>" &
                    "<STATICVARIABLES>" &
                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                    "</STATICVARIABLES>" &
                    "<TDL>" &
                    "<TDLMESSAGE>" &
                    "<REPORT NAME=""TNetSA Pending Advances"" ISMODIFY=""Yes"">" &
        "<ADD> SET: SVFROMDATE :""" & "01-Apr-" & gReMinVal & """" & "</ADD>" &
        "<ADD> SET: SVTODATE :""" & "31-Mar-" & gReMaxVal & """" & "</ADD>" &
                    "</REPORT>" &
                    "</TDLMESSAGE>" &
                    "</TDL>" &
                    "</DESC>" &
                    "</BODY>" &
                    "</ENVELOPE>"
                ElseIf (Rb_Custom.Checked = True) Then
                    ' The custom-connection option sends exactly the same envelope as the gateway
                    ' option. If neither radio button is checked, RequestXML stays Nothing.
                    RequestXML = "<ENVELOPE>" &
                    "<HEADER> " &
                    "<VERSION>1</VERSION>" &
                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                    "<TYPE>DATA</TYPE>" &
                    "<ID>TNetSA Pending Advances</ID>" &
                    "</HEADER>" &
                    "<BODY>" &
                    "<DESC>" &
                    "<STATICVARIABLES>" &
                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                    "</STATICVARIABLES>" &
                    "<TDL>" &
                    "<TDLMESSAGE>" &
                    "<REPORT NAME=""TNetSA Pending Advances"" ISMODIFY=""Yes"">" &
        "<ADD> SET: SVFROMDATE :""" & "01-Apr-" & gReMinVal & """" & "</ADD>" &
        "<ADD> SET: SVTODATE :""" & "31-Mar-" & gReMaxVal & """" & "</ADD>" &
                    "</REPORT>" &
                    "</TDLMESSAGE>" &
                    "</TDL>" &
                    "</DESC>" &
                    "</BODY>" &
                    "</ENVELOPE>"
                End If
                ' The request text is kept in gReSecFld, which is later copied into ALgReSecFld
                ' for the activity log.
                gReSecFld = RequestXML
                XmlData = Nothing
                XmlData = Response_TallyRequest() 'Geting required TallyData through Gateway
                Try
                    ' Removes every "?" from the response, including any inside data values. If
                    ' the response is Nothing, Replace throws and the error is swallowed, so
                    ' XmlData stays Nothing and the empty check below stops the method.
                    XmlData = XmlData.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any failure while getting the response ends the method here, after the progress
                ' bar is closed and screen updating is restored.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB a string compared with vbNullString is equal when it is Nothing or empty, so
            ' both an absent and a blank response leave without building a sheet.
            If XmlData = vbNullString Then
                EndProgressBar()
                Exit Sub
            Else
                '----------2023-08-06
                Try
                    Dim input As String = XmlData
                    ' Encoded CR/LF and &quot; entities are removed before parsing. The combined
                    ' "&#13;&#10;" is listed first so the pair goes as one match, and multi-line
                    ' values come out on a single line.
                    Dim specialCharRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' The removal happens on the raw text before parsing, so these entities never
                    ' reach the XmlDocument.
                    Dim output As String = specialCharRegex.Replace(input, "")
                    XmlData = output
                Catch ex As Exception
                End Try
            End If
            Try
                Dim XmlDoc As New XmlDocument
                Try
                    ' Tries to parse the cleaned text straight from memory first.
                    XmlDoc.Load(New StringReader(XmlData))      'Initailizing XML 
                Catch ex As Exception
                    ' If in-memory parsing fails, the text goes to GetNewXMLFile and the document
                    ' is loaded from test_Db.XML under pfFolderPath. If that load also fails,
                    ' control jumps to the outer handler below, and the grid stays as it is.
                    GetNewXMLFile(XmlData)
                    XmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim XMLnodeTstkItem As XmlNode                                           'Declaring node (for Accessing Data from XML)
                Dim XMLnodeTstkItemList As XmlNodeList

                'Vatiable Declaration.....................
                Dim NetSAParticulars As String = Nothing
                ' Each list below collects one field in document order. Row i of the grid is built
                ' from the i-th item of every list, so the lists must line up by position.
                Dim NetSAParticularsList As New ArrayList

                Dim NetSAOpBal As String = Nothing
                Dim NetSADebitTran As String = Nothing
                Dim NetSACreditTran As String = Nothing
                Dim NetSAOpBalList As New ArrayList
                Dim NetSAdebitTranList As New ArrayList
                Dim NetSAcreditTranList As New ArrayList

                Dim NetSAAdjust As String = Nothing
                Dim NetSAAdjustList As New ArrayList

                Dim NetSADebit As String = Nothing
                Dim NetSACredit As String = Nothing
                Dim NetSADebitTransList As New ArrayList
                Dim NetSACreditTransList As New ArrayList

                Dim NetSAClBal As String = Nothing
                Dim NetSAClBalList As New ArrayList
                '......................Reading Data from XML ====================================

                XMLnodeTstkItemList = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")     'Assign the XML node to ItemList that has to Access 
                Dim AppList As Integer
                Dim PendAdvancesList As Integer
                For Each XMLnodeTstkItem In XMLnodeTstkItemList

                    Dim XMLnodeTstkItemInList1 As XmlNodeList
                    ' Only direct children of ENVELOPE are selected. The report sends one flat
                    ' sequence per field instead of one element per record, which is why matching
                    ' is done by index.
                    XMLnodeTstkItemInList1 = XMLnodeTstkItem.SelectNodes("TNETSAPENDINGADVANCEPARTICULARS")
                    For Each XMLnodeTstkItemInPartList As XmlNode In XMLnodeTstkItemInList1
                        Try
                            NetSAParticulars = XMLnodeTstkItemInPartList.InnerText
                            NetSAParticularsList.Add(NetSAParticulars)
                        Catch ex As Exception
                        End Try
                    Next
                    AppList = 0 : PendAdvancesList = 0
                    Dim XMLnodeTstkItemInList2 As XmlNodeList
                    ' Opening balances keep their minus sign here, because the sign later decides
                    ' which grid column each one goes into.
                    XMLnodeTstkItemInList2 = XMLnodeTstkItem.SelectNodes("TNETSAPENDINGADVANCEOPBAL")
                    For Each XMLnodeTstkItemInList2OpBal As XmlNode In XMLnodeTstkItemInList2
                        Try
                            NetSAOpBal = XMLnodeTstkItemInList2OpBal.InnerText
                            NetSAOpBalList.Add(NetSAOpBal)

                        Catch ex As Exception
                        End Try
                    Next

                    Dim XMLnodeTstkItemInList3 As XmlNodeList
                    ' Credit and debit amounts sit one level down, under
                    ' TNETSAPENDINGADVANCETRANSACTIONS.
                    XMLnodeTstkItemInList3 = XMLnodeTstkItem.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCECREDIT")
                    For Each XMLnodeTstkItemInList3CreditTran As XmlNode In XMLnodeTstkItemInList3
                        Try
                            NetSACreditTran = XMLnodeTstkItemInList3CreditTran.InnerText
                            ' The sign is dropped so credit amounts are stored as positive
                            ' figures; the credit column itself shows the side.
                            NetSACreditTran = NetSACreditTran.Replace("-", "")
                            NetSAcreditTranList.Add(NetSACreditTran)

                        Catch ex As Exception
                        End Try
                    Next


                    Dim XMLnodeTstkItemInList4 As XmlNodeList
                    XMLnodeTstkItemInList4 = XMLnodeTstkItem.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCEDEBIT")
                    For Each XMLnodeTstkItemInList4DebitTran As XmlNode In XMLnodeTstkItemInList4
                        Try
                            NetSADebitTran = XMLnodeTstkItemInList4DebitTran.InnerText

                            ' Debit amounts are also stored without a sign, the same way as
                            ' credits.
                            NetSADebitTran = NetSADebitTran.Replace("-", "")
                            NetSAdebitTranList.Add(NetSADebitTran)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim XMLnodeTstkItemInList7 As XmlNodeList
                    ' Closing balances keep their sign for the same column split used for opening
                    ' balances.
                    XMLnodeTstkItemInList7 = XMLnodeTstkItem.SelectNodes("TNETSAPENDINGADVANCECLBAL")
                    For Each XMLnodeTstkItemInList7ClBal As XmlNode In XMLnodeTstkItemInList7
                        Try
                            NetSAClBal = XMLnodeTstkItemInList7ClBal.InnerText
                            NetSAClBalList.Add(NetSAClBal)
                        Catch ex As Exception
                        End Try
                    Next

                    '-----Adding XML Data into DataGridView -----------
                    For i = 0 To XMLnodeTstkItemInList1.Count - 1
                        ' One row is added per particulars element. If another list is shorter,
                        ' Item(i) throws inside its own Try, and that cell is left blank while the
                        ' row is kept.
                        DGV_PendingAdvances.Rows.Add()
                        Try
                            ' RowCount - 1 points to the row just added.
                            DGV_PendingAdvances.Rows((DGV_PendingAdvances.RowCount - 1)).Cells(0).Value = NetSAParticularsList.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            ' A negative opening balance goes to column index 1, and any other
                            ' value goes to column index 2. For example, "-1500.00" lands in index
                            ' 1 and "2500.00" in index 2.
                            If NetSAOpBalList.Item(i).Contains("-") Then
                                DGV_PendingAdvances.Rows((DGV_PendingAdvances.RowCount - 1)).Cells(1).Value = NetSAOpBalList.Item(i)
                            Else
                                DGV_PendingAdvances.Rows((DGV_PendingAdvances.RowCount - 1)).Cells(2).Value = NetSAOpBalList.Item(i)
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' Credits fill column index 3, before debits at index 4.
                            DGV_PendingAdvances.Rows((DGV_PendingAdvances.RowCount - 1)).Cells(3).Value = NetSAcreditTranList.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_PendingAdvances.Rows((DGV_PendingAdvances.RowCount - 1)).Cells(4).Value = NetSAdebitTranList.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Closing balances use the same split: a minus sign sends the value to
                            ' index 5, anything else to index 6.
                            If NetSAClBalList.Item(i).Contains("-") Then
                                DGV_PendingAdvances.Rows((DGV_PendingAdvances.RowCount - 1)).Cells(5).Value = NetSAClBalList.Item(i)
                            Else
                                DGV_PendingAdvances.Rows((DGV_PendingAdvances.RowCount - 1)).Cells(6).Value = NetSAClBalList.Item(i)
                            End If
                        Catch ex As Exception
                        End Try
                    Next


                Next
                ' GFName names this report; it is sent to the activity log and used to look up the
                ' sheet name.
                GFName = "LL_PendingAdvances"
                Try
                    ' On a rerun (TCAAT_Rerun_Status "Yes") no activity-log entry is written.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            Call GetCompanyName()
                        Catch ex As Exception
                        End Try
                        ' Copies the report name and request fields into the activity-log
                        ' variables before TCAAT_AddTo_Table records them.
                        ALgReActualFuncName = GFName
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ' Workbook name, sheet name and path are each read in their own Try,
                            ' so one missing value does not stop the others from being recorded.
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
                        ' The log entry is written after the fields above are filled in.
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A parse or read failure only closes the progress bar; the method still goes on
                ' to build a sheet from whatever rows the grid holds.
                EndProgressBar()
            End Try
            '2023-03-01******************************************************************************
            GFName = "LL_PendingAdvances"
            ' With no rows, a sheet is still created so the user sees an explicit "No Records
            ' Found" result.
            If DGV_PendingAdvances.RowCount = 0 Then 'If Xml does not contain any data.....
                ' The second argument of Worksheets.Add is After, so the new sheet goes right
                ' after the current active sheet and becomes active itself.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)) 'Create a worksheet 
                Dim flname As String = GFName
                Try
                    Dim shtname As String
                    shtname = ListOfSheetNames(flname)
                    ' The sheet name is "Vch_" followed by the name ListOfSheetNames returns for
                    ' this report.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & shtname
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found" 'Display No records found
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True 'Make it as Bold
                    ' Leaves without the formatting steps below. If any step in this Try fails,
                    ' those steps run on the new sheet instead.
                    Exit Sub
                Catch ex As Exception
                End Try
            Else
                Dim flname As String = GFName
                ' Same placement as the empty case: a new active sheet after the current one.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)) ' Create New Sheet
                Try
                    Dim shtname As String
                    shtname = ListOfSheetNames(flname)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & shtname 'Rename The Worksheet
                Catch ex As Exception
                End Try

                Try
                    Call Delimiters()
                Catch ex As Exception
                End Try
                For itmP = 0 To DGV_PendingAdvances.Columns.Count - 1
                    ' Excel cells are 1-based while grid columns are 0-based, so column itmP goes
                    ' to sheet column itmP + 1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, itmP + 1) = DGV_PendingAdvances.Columns(itmP).HeaderText.ToString 'Fill Column Names
                Next

                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    '.........Selecting all the contents of DataGridView............
                    DGV_PendingAdvances.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_PendingAdvances.SelectAll()

                    ' The grid's selection is turned into tab-separated Unicode text, so pasting
                    ' it spreads values across columns.
                    Dim clipboardContent As String = TryCast(DGV_PendingAdvances.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(clipboardContent, TextDataFormat.UnicodeText)
                    'paste data from clip board                  
                    .Range("A2:" & ConvertToLetter(DGV_PendingAdvances.ColumnCount) & DGV_PendingAdvances.RowCount + 1, misValue).Select()
                    .Paste()
                    ' Clearing the clipboard also drops anything the user had copied before.
                    Clipboard.Clear()
                End With
                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33 ' Tab Color Change
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select()
                ' Row 2 is selected before FreezePanes, so the freeze keeps header row 1 in view.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                '-----(2023-09-26)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Any column wider than 80 after AutoFit is capped at 80 and wraps its text, so
                ' long particulars do not make very wide columns.
                For colIdx As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count() - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIdx + 1).entirecolumn.select()
                    If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIdx + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIdx + 1).select()
                Next

            End If
            '---End(2023-03-01)***********************************************************************
            'Re-arranging into the Particular Format....................
            Try
                ' Column A (particulars) is left-aligned and columns B to E are right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            '-----------2023-08-31------Change as Data Format as Number
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                ' The Comma style gives the amount columns B to G, which match grid indexes 1 to
                ' 6, a number format.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            ' Excel prompts are turned off while the replacements below run.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                ' Column B holds only negative opening balances, so removing "-" leaves the amount
                ' while the column still shows the side. For example, "-1500.00" shows as 1500.00.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                ' Column D holds credits, which were already stored without a sign.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
                ' Column F holds only negative closing balances, handled the same way as column B.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            'For Putting A Filter.......................
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Adds an AutoFilter to the block of data around A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            '--------------2023-01-09---to Hormonise the column names and Sheet Names
            Try
                ' The column headers are renamed first and the sheet name second, each by its own
                ' routine.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            '-----2023-08-18----
            Try
                ' If the first five cells of row 2 are all empty, the sheet is treated as having
                ' no data rows.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 covers every cell of a sheet, so the whole sheet is cleared
                    ' before the message is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit
                End If
            Catch ex As Exception
            End Try

            '---2023-08-27
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The header row is centered again after the formatting steps above.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            ' At the normal end, alerts and screen updating are both left off.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            EndProgressBar()
        Catch ex As Exception
            ' This handler catches any failure not handled inside. It closes the progress bar,
            ' shows the error, and turns screen updating back on.
            EndProgressBar()
            '----------2024-02-26
            MessageBox.Show("Pending Advances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub
End Class
