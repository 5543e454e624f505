' Sends an XML export request for the "GST HSNSAC Summary" report, cleans and parses the XML
' reply, fills Dgv_GSTR2HSNSACSummary with one row per GSTTRGLHSNSAC element, and then copies that
' grid into a new worksheet of the active workbook. The steps run in a fixed order. The request
' text is passed to Response_TallyRequest through GlobalVariable1.RequestXML, and the reply string
' is then scrubbed in several passes. Each tag is read into its own ArrayList, and the lists are
' joined by position into grid rows. The sheet is filled by pasting the grid's clipboard text,
' then formatted, then checked once more for an empty result. Most step failures are swallowed,
' while connection, parse and other uncaught errors end in a message box.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Management
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports Excel = Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports System.Deployment.Application
Imports System.Data

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the result sheet from the export reply. It appends rows to the grid, so rows already
    ''' in Dgv_GSTR2HSNSACSummary are pasted along with the new ones. Either a "No Record Found"
    ''' sheet or a filled, formatted sheet ends up active.
    ''' </summary>
    Sub GST_GSTR2HSNSACSummary()

        ' Screen redraw and alert prompts are turned off for the whole run. The error handlers
        ' below set ScreenUpdating back to True before they leave.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The progress window stays open until GlobalVariable1.EndProgressBar is called. Each
            ' exit path below calls it.
            WINCER_PF.processThread.Show("Extracting GSTR-2 HSNSAC Summary details...Please Wait")
            Dim RespNme As String = Nothing
            GlobalVariable1.RequestXML = Nothing

            Try
                ' The request asks for a data export of the named report in XML format
                ' (SVEXPORTFORMAT). Response_TallyRequest takes no arguments, so this shared field
                ' must be set before that call.
                GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                         "<HEADER>" &
                                         "<VERSION>1</VERSION>" &
                                         "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                         "<TYPE>Data</TYPE>" &
                                         "<ID>GST HSNSAC Summary</ID>" &
                                         "</HEADER>" &
                                         "<BODY>" &
                                         "<DESC>" &
                                         "<STATICVARIABLES>" &
                                         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                         "</STATICVARIABLES>" &
                                         "<TDL>" &
                                         "<TDLMESSAGE>" &
                                         "<REPORT NAME=""GST HSNSAC Summary"" ISMODIFY=""Yes"">" &
                                         "</REPORT>" &
                                         "</TDLMESSAGE>" &
                                         "</TDL>" &
                                         "</DESC>" &
                                         "</BODY>" &
                                         "</ENVELOPE>"

                RespNme = Nothing
                ' A connection or request failure throws into the Catch below, which reports
                ' "Error in Tally Connection" and leaves the method.
                RespNme = Response_TallyRequest()

                Try
                    'Replace Invalid char from XML stream
                    RespNme = RespNme.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Runs only when building or sending the request failed. It closes the progress
                ' window and restores redraw before exiting.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' VB's "=" treats an empty string as equal to Nothing, so both a null reply and a ""
            ' reply stop here with no sheet created.
            If RespNme = Nothing Then GlobalVariable1.EndProgressBar() : Exit Sub

            Try
                Dim inputStr As String = RespNme

                'Replace Invalid char from XML stream
                Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' This drops encoded CR, LF and quote entities instead of replacing them, e.g.
                ' "A&#13;&#10;B" becomes "AB". A quote inside a value disappears entirely.
                Dim rtn1 As String = rgx.Replace(inputStr, "")
                RespNme = rtn1

            Catch ex As Exception
            End Try

            Try
                'Replace Invalid char from XML stream
                RespNme = RespNme.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As New XmlDocument
                Try
                    ' The reply is parsed from memory first. If parsing fails, GetNewXMLFile is
                    ' given the raw text and the fallback load reads test_Db.XML from the shared
                    ' folder. That file is deleted again near the end.
                    xmlDoc.Load(New IO.StringReader(RespNme))
                Catch ex As Exception
                    'get salvaged xml file
                    GetNewXMLFile(RespNme)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim rMaster As XmlNodeList
                ' The absolute path "/ENVELOPE" matches only a root element named ENVELOPE. Any
                ' other root gives an empty list, and no rows are added.
                rMaster = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim GSTR2_HSNSAC_Summary As String = Nothing
                Dim SELECTCustomer As XmlNodeList
                Dim VoucherParty As XmlNodeList
                Dim Particulars As String = Nothing

                Dim Type As XmlNodeList
                Dim vchtype As String = Nothing

                Dim BaseUnits As XmlNodeList
                Dim billno As String = Nothing

                Dim Quantity As XmlNodeList
                Dim billtype As String = Nothing

                Dim TotalInvAmt As XmlNodeList
                Dim billdate As String = Nothing

                Dim AssessableVal As XmlNodeList
                Dim billamount As String = Nothing

                Dim IGSTAmt As XmlNodeList
                Dim Narration As String = Nothing

                Dim CGSTAmt As XmlNodeList
                Dim Narration1 As String = Nothing

                Dim SGSTAmt As XmlNodeList
                Dim Narration2 As String = Nothing

                Dim CESSAmt As XmlNodeList
                Dim Narration3 As String = Nothing

                Dim TotalTaxAmt As XmlNodeList
                Dim Narration4 As String = Nothing

                ' Every GSTTRGL... tag is gathered separately from the ENVELOPE's direct children,
                ' in document order. Row i later takes the i-th item of each list, so the export
                ' must list these tags as flat siblings in the same record order.
                For Each objMaster As XmlNode In rMaster

                    SELECTCustomer = objMaster.SelectNodes("GSTTRGLHSNSAC")
                    GSTR2_HSNSAC_Summary = Nothing
                    Dim GSTR2_HSNSAC_Summary_Arr As New ArrayList

                    For Each objName As XmlNode In SELECTCustomer
                        Try
                            ' InnerText joins the text of all descendants, so a nested tag's text
                            ' is included in the value.
                            GSTR2_HSNSAC_Summary = objName.InnerText
                            GSTR2_HSNSAC_Summary_Arr.Add(GSTR2_HSNSAC_Summary)
                        Catch ex As Exception

                        End Try
                    Next

                    VoucherParty = objMaster.SelectNodes("GSTTRGLVCHPARTICULARS")
                    Particulars = Nothing
                    Dim VoucherPartyArr As New ArrayList

                    For Each objName As XmlNode In VoucherParty
                        Try
                            Particulars = objName.InnerText
                            VoucherPartyArr.Add(Particulars)
                        Catch ex As Exception

                        End Try
                    Next

                    Type = objMaster.SelectNodes("GSTTRGLTYPEOFSUPPLY")
                    vchtype = Nothing
                    Dim vchtypeArr As New ArrayList

                    For Each objName As XmlNode In Type
                        Try
                            vchtype = objName.InnerText
                            vchtypeArr.Add(vchtype)

                        Catch ex As Exception

                        End Try
                    Next

                    BaseUnits = objMaster.SelectNodes("GSTTRGLBASEUOM")
                    billno = Nothing
                    Dim billnoArr As New ArrayList

                    For Each objName As XmlNode In BaseUnits
                        Try
                            billno = objName.InnerText
                            billnoArr.Add(billno)
                        Catch ex As Exception

                        End Try
                    Next

                    Quantity = objMaster.SelectNodes("GSTTRGLQUANTITY")
                    billtype = Nothing
                    Dim billtypeArr As New ArrayList

                    For Each objName As XmlNode In Quantity
                        Try
                            billtype = objName.InnerText
                            billtypeArr.Add(billtype)
                        Catch ex As Exception

                        End Try
                    Next

                    TotalInvAmt = objMaster.SelectNodes("GSTTRGLVCHTOTALINVAMT")
                    billdate = Nothing
                    Dim billdateArr As New ArrayList

                    For Each objName As XmlNode In TotalInvAmt
                        Try
                            ' billdate holds the GSTTRGLVCHTOTALINVAMT value, despite its name.
                            ' Every variable below also takes its content from the tag it is read
                            ' from, not from what its name says.
                            billdate = objName.InnerText
                            Try
                                ' Every "-" is removed, which drops the sign of a negative amount.
                                ' For example, "-1250.00" becomes "1250.00". A hyphen anywhere
                                ' else in the text is removed too.
                                billdate = billdate.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            billdateArr.Add(billdate)
                        Catch ex As Exception

                        End Try
                    Next

                    AssessableVal = objMaster.SelectNodes("GSTTRGLVCHASSESSABLEVALUE")
                    billamount = Nothing
                    Dim billamountArr As New ArrayList

                    For Each objName As XmlNode In AssessableVal
                        Try
                            billamount = objName.InnerText
                            Try
                                ' The assessable value loses its minus signs in the same way, so
                                ' these columns always show unsigned figures.
                                billamount = billamount.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            billamountArr.Add(billamount)
                        Catch ex As Exception

                        End Try
                    Next

                    IGSTAmt = objMaster.SelectNodes("GSTTRGLVCHIGSTAMT")
                    Narration = Nothing
                    Dim NarrationArr As New ArrayList

                    For Each objName As XmlNode In IGSTAmt
                        Try
                            Narration = objName.InnerText
                            Try
                                ' The IGST, CGST, SGST, cess and total-tax amounts that follow are
                                ' all unsigned the same way before they are stored.
                                Narration = Narration.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            NarrationArr.Add(Narration)
                        Catch ex As Exception

                        End Try
                    Next

                    CGSTAmt = objMaster.SelectNodes("GSTTRGLVCHCGSTAMT")
                    Narration1 = Nothing
                    Dim Narration1Arr As New ArrayList

                    For Each objName As XmlNode In CGSTAmt
                        Try
                            Narration1 = objName.InnerText
                            Try
                                Narration1 = Narration1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            Narration1Arr.Add(Narration1)
                        Catch ex As Exception

                        End Try
                    Next

                    SGSTAmt = objMaster.SelectNodes("GSTTRGLVCHSGSTAMT")
                    Narration2 = Nothing
                    Dim Narration2arr As New ArrayList

                    For Each objName As XmlNode In SGSTAmt
                        Try
                            Narration2 = objName.InnerText
                            Try
                                Narration2 = Narration2.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            Narration2arr.Add(Narration2)
                        Catch ex As Exception

                        End Try
                    Next

                    CESSAmt = objMaster.SelectNodes("GSTTRGLVCHCESSAMT")
                    Narration3 = Nothing
                    Dim Narration3arr As New ArrayList

                    For Each objName As XmlNode In CESSAmt
                        Try
                            Narration3 = objName.InnerText
                            Try
                                Narration3 = Narration3.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            Narration3arr.Add(Narration3)
                        Catch ex As Exception

                        End Try
                    Next

                    TotalTaxAmt = objMaster.SelectNodes("GSTTRGLVCHTOTALTAXAMT")
                    Narration4 = Nothing
                    Dim Narration4arr As New ArrayList

                    For Each objName As XmlNode In TotalTaxAmt
                        Try
                            Narration4 = objName.InnerText
                            Try
                                Narration4 = Narration4.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            Narration4arr.Add(Narration4)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The row count comes only from the GSTTRGLHSNSAC list. If another list is
                    ' shorter, its index throws, the Catch skips it, and that cell stays blank.
                    ' For example, 3 HSNSAC nodes and 2 GSTTRGLQUANTITY nodes leave column 4 of
                    ' row 3 empty. Extra items in longer lists are ignored.
                    For i As Integer = 0 To SELECTCustomer.Count - 1
                        ' Rows.Add appends at the end, so RowCount - 1 addresses the row just
                        ' added.
                        Dgv_GSTR2HSNSACSummary.Rows.Add()
                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(0).Value = GSTR2_HSNSAC_Summary_Arr(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(1).Value = VoucherPartyArr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(2).Value = vchtypeArr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(3).Value = billnoArr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(4).Value = billtypeArr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(5).Value = billdateArr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(6).Value = billamountArr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(7).Value = NarrationArr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(8).Value = Narration1Arr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(9).Value = Narration2arr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(10).Value = Narration3arr(i)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR2HSNSACSummary.Rows(Dgv_GSTR2HSNSACSummary.RowCount - 1).Cells(11).Value = Narration4arr(i)

                        Catch ex As Exception
                        End Try

                    Next
                Next
                ' Sets the base name used below to build the new sheet's name.
                GFName = "GSTR2_HSNSAC_Summary"
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Dim msg As String = Nothing
            ' An empty grid gets a placeholder sheet and then jumps past the paste and width steps
            ' to the shared formatting at processOver.
            If Dgv_GSTR2HSNSACSummary.RowCount = 0 Then

                ' The second argument of Worksheets.Add is After, so the new sheet is placed right
                ' after the active sheet and becomes the active sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shtName1 As String = GlobalVariable1.GFName

                Try
                    ' "Mst_" plus "GSTR2_HSNSAC_Summary" is 24 characters, which is within Excel's
                    ' 31-character limit. If the rename fails, for example because the name
                    ' already exists, the error is ignored and the default sheet name stays.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & shtName1
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Select()

                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                ' Colour index 4 in the default palette colours the sheet tab green.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.Cells(1, 1).Select()

                GoTo processOver

            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shtName1 As String = GlobalVariable1.GFName

                Try
                    ' The name is looked up in GlobalVariable1.ListOfSheetNames rather than used
                    ' directly. If the rename fails, the Catch retries with the current
                    ' millisecond appended, so "Mst_X" becomes something like "Mst_X437" to avoid
                    ' a duplicate name.
                    Dim BShtNme As String = GlobalVariable1.ListOfSheetNames(shtName1)  ' Sheet name can not be of more than 31 characters in excel
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & BShtNme

                Catch ex As Exception
                    Dim BShtNme1 As String = GlobalVariable1.ListOfSheetNames(shtName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & BShtNme1 & Now.Millisecond
                End Try


                Try
                    GlobalVariable1.Delimiters()

                Catch ex As Exception
                End Try

                ' Row 1 gets the grid's column header texts in column order, so sheet column i+1
                ' matches grid column i.
                For i As Integer = 0 To Dgv_GSTR2HSNSACSummary.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_GSTR2HSNSACSummary.Columns(i).HeaderText.ToString
                Next
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").EntireRow.Font.Bold = True
                End With

                ' Headers are left out of the copy because row 1 already holds them. The copied
                ' text therefore starts at the first data row.
                Dgv_GSTR2HSNSACSummary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_GSTR2HSNSACSummary.SelectAll()
                Dim DataObj As DataObject = Dgv_GSTR2HSNSACSummary.GetClipboardContent()
                If Not (DataObj Is Nothing) Then
                    ' Puts the grid's tab-separated Unicode text on the system clipboard,
                    ' replacing whatever the user had there.
                    Clipboard.SetText(CType(DataObj.GetData(DataFormats.UnicodeText), String), TextDataFormat.UnicodeText)
                End If

                With Globals.ThisAddIn.Application.ActiveSheet
                    ' The target runs from A2 to the last grid column, one row lower than the grid
                    ' row count because of the header row. For example, 5 grid rows fill sheet
                    ' rows 2 to 6.
                    .Range("A2:" + GlobalVariable1.ConvertToLetter(Dgv_GSTR2HSNSACSummary.ColumnCount) + CStr(Dgv_GSTR2HSNSACSummary.RowCount + 1)).Select()
                    .Paste()
                End With
                ' Clears the clipboard after the paste so the copied text does not stay there.
                Clipboard.Clear()

                ' Later lines fetch ActiveSheet again through Application each time rather than
                ' reusing a held reference.
                Call releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, FreezePanes keeps the header row visible while the user
                ' scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Any column that autofit made wider than 80 is capped at 80 and set to wrap text,
                ' so long particulars grow in height instead of width.
                For i As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If

' Both branches meet here, so the alignment, Comma style and filter steps below also run on the
' "No Record Found" sheet.
processOver:
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try

                ' Each formatting step has its own Try, so a failure in one step does not stop the
                ' others. Columns A to D are left-aligned as text.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Columns E to L are right-aligned, which fits the numeric columns the grid fills
                ' from index 4 onward.
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:L2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' The Comma number style formats the amount columns F to L with thousands
                ' separators and two decimals.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:L").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            GlobalVariable1.EndProgressBar()

            Try
                ' Deletes the salvaged XML written for the fallback load, if one was written, so a
                ' later run does not find it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 toggles a filter over the contiguous region around A1, which
                ' here is the header row plus the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()


            Catch ex As Exception
            End Try
            Try
                ' These calls run last on the finished sheet, after the data and formatting are in
                ' place.
                Call HormoniseColName()
                Call HormoniseWorksheetName()

            Catch ex As Exception

            End Try

            Try
                ' Checks whether the first five cells of row 2 are all empty. "And" evaluates
                ' every operand, so all five cells are read. An empty cell's Value compares equal
                ' to Nothing.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 covers the entire worksheet, so every value is cleared before
                    ' the "No Records Found" marker is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()

                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception
            ' Catches anything the inner handlers let through. Redraw and alerts are restored
            ' here, since execution does not reach the normal end.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            GlobalVariable1.EndProgressBar()
        End Try
    End Sub
End Class
