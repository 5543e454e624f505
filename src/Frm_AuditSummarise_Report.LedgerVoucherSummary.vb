' Builds the ledger-voucher sheet of the audit summary in the active Excel workbook. For each
' ledger left checked in Chk_SelectLedger1, it sends an XML export request for the chosen date
' range, cleans the response text, parses it with XmlDocument, and adds one grid row to
' DGV_LedVch_Summary1 per DSPVCHDATE element. Sibling elements are paired with that date by their
' position. After all ledgers are read, the grid either becomes a "No Records Found" sheet or is
' pasted into a new sheet through the clipboard, then trimmed, sorted and given parent and primary
' group columns by VLOOKUP against the sheet named in Deleted_ShtName1. Ledger, SheetFileName,
' LedgerVchSummary_Del, NoRecord_All and ShtArrangement are class-level state written here and
' shared with the rest of the form.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Http
Imports System.Xml
Imports PRISAREX_PF
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each tblCol_ list holds one column of one ledger's response in document order, and entry g
    ''' of every list goes into grid row g. Keeping these lists aligned is what keeps a voucher's
    ''' date, account, type, number, amounts and narration on the same row.
    ''' </summary>
    Private Sub LedgerVoucherSummary()
        Dim stResponse1 As String = Nothing
        Dim StringAllColumnValues As String = Nothing
        Dim strAllColumnsValues_ParentGroupName As String = Nothing
        Dim strAllColumnsValues_VoucherNo As String = Nothing
        Dim strAllColumnsValues_VoucherType As String = Nothing
        Dim strAllColumnsValues_VoucherAmt As String = Nothing
        Dim strAllColumnsValues_VoucherAmt1 As String = Nothing
        Dim strAllColumnsValues_NarrationExplode As String = Nothing
        Dim tblCol_GroupName As ArrayList
        Dim tblCol_ParentGroupName As ArrayList
        Dim tblCol_VoucherNo As ArrayList
        Dim tblCol_VoucherType As ArrayList
        Dim tblCol_VoucherAmt As ArrayList
        Dim tblCol_VoucherAmt1 As ArrayList
        Dim tblCol_NarrationExplode As ArrayList
        ' Excel alerts and screen updating are switched off before the loop, so that sheet adds
        ' and deletes give no prompts and the many cell writes are not redrawn one by one.
        GlobalVariable1.RequestXML = Nothing
        GlobalVariable1.STartProgressBar()
        LoadValidLedger1()
        ' The loop below walks only the checked items of Chk_SelectLedger1, so whatever is checked
        ' after this call decides which ledgers are exported.
        GlobalVariable1.SelectAll(Chk_SelectLedger1)
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        '=========================== CODE FOR CHECKED LIST ======================

        For Each ItemChecked1 In Chk_SelectLedger1.CheckedItems
            ' Ledger has no Dim and is shared state. After the loop ends, it still holds the last
            ' ledger processed, and the no-record branch further down reads that value.
            Ledger = ItemChecked1.ToString

            ' The ledger name goes into the request XML as element text, so a bare "&" would make
            ' the request malformed and is written as "&amp;".
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("'") Then
                Try
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            Else
                Ledger = Ledger
            End If

            Try
                If Rb_TallyGateway.Checked = True Then
                    ' Both option buttons build the same request, with the ledger name and both
                    ' dates spliced in. Dates are written as day/month/year with no zero padding,
                    ' so the fifth day of the fourth month becomes "5/4/" followed by the year. If
                    ' neither button is checked, RequestXML keeps its earlier value.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                stResponse1 = Nothing
                stResponse1 = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Every "?" is dropped from the response text. If the call returned Nothing,
                    ' Replace throws, the empty catch absorbs it, and stResponse1 stays Nothing.
                    stResponse1 = stResponse1.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' On failure, the message is shown but the loop body carries on with whatever
                ' stResponse1 holds. The parsing step below then fails, and that failure records
                ' the ledger in NoRecord_All.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Call EndProgressBar()

            End Try


            Try
                Call GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try

            Dim XMLresult As String = Nothing
            XMLresult = RTxt_XML1.Text
            XMLresult = stResponse1
            If Not String.IsNullOrEmpty(XMLresult) Then Clipboard.SetText(XMLresult)
            ' The sheet added here becomes the active sheet, and it is the one deleted a few steps
            ' further down.
            Dim s As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Carriage returns and line feeds become spaces first. The narration patch
                    ' below matches a run of spaces between tags, so it only works on the
                    ' flattened text.
                    XMLresult = XMLresult.Replace(Chr(13), " ")
                Catch ex As Exception

                End Try
                Try
                    XMLresult = XMLresult.Replace(Chr(10), " ")

                Catch ex As Exception

                End Try
                ' Grid rows are driven by the count of DSPVCHDATE elements, so dropping empty date
                ' elements keeps them from producing rows.
                If XMLresult.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    XMLresult = XMLresult.Replace("<DSPVCHDATE></DSPVCHDATE>", "")

                End If
                If XMLresult.Contains("</DSPVCHCRAMT>") Then
                    ' An empty narration element is placed after every credit-amount element, so
                    ' each voucher ends with one VCHLEDNARREXPLOSION and the narration list stays
                    ' in step with the others.
                    XMLresult = XMLresult.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT>" + "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where a real narration already follows, the inserted empty one is removed again.
                ' For example, "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                ' <VCHLEDNARREXPLOSION>" becomes "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>". This
                ' only happens when exactly six spaces separate the tags.
                If XMLresult.Contains("</DSPVCHCRAMT>" + "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    XMLresult = XMLresult.Replace("</DSPVCHCRAMT>" + "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>" + "      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            stResponse1 = XMLresult
            Try
                ' Double quotes are stripped and the ends trimmed before parsing. If the text is
                ' Nothing, the empty catch absorbs the exception.
                stResponse1 = stResponse1.Replace(Chr(34), "").Trim()
            Catch ex As Exception

            End Try

            Try
                System.Windows.Forms.Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                ' Alerts are off for the delete, so Excel asks for no confirmation. They are
                ' switched back on straight after.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.delete()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

            End Try
            Call EndProgressBar()
            Call processThread.Show("Extracting " & [Ledger] & " Transactions...Please wait...")
            If stResponse1 = Nothing Then
                Call EndProgressBar()
            Else
                Try
                    Dim subjectNo As String = stResponse1
                    ' Encoded carriage returns, line feeds and &quot; entities are removed before
                    ' parsing, so they do not reach cell values.
                    Dim rY As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim subjectYes As String = rY.Replace(subjectNo, "")
                    stResponse1 = subjectYes
                Catch ex As Exception
                End Try
            End If

            Dim xml As XmlDocument
            Try
                xml = New XmlDocument()
                Try
                    ' Parsing first tries the text directly. If that throws, the text is handed to
                    ' GetNewXMLFile, and the file at the fixed path under pfFolderPath is loaded
                    ' instead. The same file is deleted after sorting.
                    xml.Load(New StringReader(stResponse1))
                Catch ex As Exception
                    Call GetNewXMLFile(stResponse1)
                    xml.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Try
                    stResponse1 = stResponse1.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' Only the root ENVELOPE is selected, and each column is then read from its direct
                ' children by element name. Every voucher is therefore a run of sibling elements,
                ' matched to the others only by position.
                Dim xnList As XmlNodeList = xml.DocumentElement.SelectNodes("/ENVELOPE")

                StringAllColumnValues = Nothing
                ' The column lists are rebuilt for every ledger, so index g always refers to the
                ' current ledger's response.
                tblCol_GroupName = New ArrayList
                strAllColumnsValues_ParentGroupName = Nothing
                tblCol_ParentGroupName = New ArrayList
                strAllColumnsValues_VoucherNo = Nothing
                tblCol_VoucherNo = New ArrayList
                strAllColumnsValues_VoucherType = Nothing
                tblCol_VoucherType = New ArrayList
                strAllColumnsValues_VoucherAmt = Nothing
                tblCol_VoucherAmt = New ArrayList
                strAllColumnsValues_VoucherAmt1 = Nothing
                tblCol_VoucherAmt1 = New ArrayList
                strAllColumnsValues_NarrationExplode = Nothing
                tblCol_NarrationExplode = New ArrayList
                For Each xn As XmlNode In xnList
                    Dim xnNodes As Integer = 0
                    Dim XmlDSColList_GroupName1 As XmlNodeList = xn.SelectNodes("DSPVCHDATE")
                    For Each xn1 As XmlNode In XmlDSColList_GroupName1
                        Try
                            StringAllColumnValues = xn1.InnerText
                            ' A recognised date is written as year-month-day so the date column
                            ' sorts in date order. Other text is kept as received.
                            StringAllColumnValues = If(IsDate(StringAllColumnValues), CDate(StringAllColumnValues).ToString("yyyy-MM-dd"), StringAllColumnValues)
                            tblCol_GroupName.Add(StringAllColumnValues)

                        Catch ex As Exception
                        End Try

                    Next
                    Dim XmlDSColList_ParentGroupName1 As XmlNodeList = xn.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each xn1 As XmlNode In XmlDSColList_ParentGroupName1
                        Try
                            strAllColumnsValues_ParentGroupName = xn1.InnerText
                            tblCol_ParentGroupName.Add(strAllColumnsValues_ParentGroupName)

                        Catch ex As Exception

                        End Try

                    Next
                    Dim XmlDSColList_VoucherNo1 As XmlNodeList = xn.SelectNodes("DSPVCHTYPE")
                    For Each xn1 As XmlNode In XmlDSColList_VoucherNo1
                        Try
                            ' An empty voucher type becomes "-", so the cell is never blank. Rows
                            ' whose column D is blank are deleted later, so this keeps such rows.
                            If xn1.InnerText <> "" Then
                                strAllColumnsValues_VoucherNo = xn1.InnerText
                            Else
                                strAllColumnsValues_VoucherNo = "-"

                            End If
                            tblCol_VoucherNo.Add(strAllColumnsValues_VoucherNo)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim XmlDSColList_VoucherType1 As XmlNodeList = xn.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each xn1 As XmlNode In XmlDSColList_VoucherType1
                        Try
                            If xn1.InnerText <> "" Then

                                strAllColumnsValues_VoucherType = xn1.InnerText
                                ' The first six characters are removed, the text is trimmed, and
                                ' then the last character is removed. For example, "abcdefXYZ)"
                                ' becomes "XYZ". If the text is shorter than six characters,
                                ' Remove throws, the catch absorbs it, and no entry is added for
                                ' that node.
                                strAllColumnsValues_VoucherType = strAllColumnsValues_VoucherType.Remove(0, 6).Trim()
                                strAllColumnsValues_VoucherType = strAllColumnsValues_VoucherType.Trim.Remove(strAllColumnsValues_VoucherType.Length - 1)

                            Else
                                strAllColumnsValues_VoucherType = "-"

                            End If
                            tblCol_VoucherType.Add(strAllColumnsValues_VoucherType)

                        Catch ex As Exception

                        End Try

                    Next
                    Dim XmlDSColList_VoucherAmt1 As XmlNodeList = xn.SelectNodes("DSPVCHDRAMT")
                    For Each xn1 As XmlNode In XmlDSColList_VoucherAmt1
                        Try
                            strAllColumnsValues_VoucherAmt = xn1.InnerText
                            ' All minus signs are removed from debit amounts, so "-1500.00" is
                            ' stored as "1500.00".
                            strAllColumnsValues_VoucherAmt = strAllColumnsValues_VoucherAmt.Replace("-", "")
                            tblCol_VoucherAmt.Add(strAllColumnsValues_VoucherAmt)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim XmlDSColList_VoucherAmt2Data As XmlNodeList = xn.SelectNodes("DSPVCHCRAMT")
                    For Each xn1 As XmlNode In XmlDSColList_VoucherAmt2Data
                        Try
                            strAllColumnsValues_VoucherAmt1 = xn1.InnerText
                            tblCol_VoucherAmt1.Add(strAllColumnsValues_VoucherAmt1)
                        Catch ex As Exception

                        End Try
                    Next
                    Try
                        Dim XmlDSColList_NarrationExplode As XmlNodeList = xn.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each xn1 As XmlNode In XmlDSColList_NarrationExplode
                            Try
                                If xn1.InnerText <> "" Then
                                    strAllColumnsValues_NarrationExplode = xn1.InnerText
                                Else
                                    strAllColumnsValues_NarrationExplode = "-"
                                End If


                                tblCol_NarrationExplode.Add(strAllColumnsValues_NarrationExplode)
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception
                        ' If selecting the narration nodes throws, one "-" is added in their
                        ' place.
                        strAllColumnsValues_NarrationExplode = "-"
                        tblCol_NarrationExplode.Add(strAllColumnsValues_NarrationExplode)
                    End Try


                    ' One row is added for each date element. A list with fewer entries than that
                    ' throws on tblCol_...(g), the catch absorbs it, and that cell stays empty.
                    For g = 0 To XmlDSColList_GroupName1.Count - 1
                        DGV_LedVch_Summary1.Rows.Add()

                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(0).Value = tblCol_GroupName(g)

                        Catch ex As Exception

                        End Try

                        Try
                            ' The name was escaped as "&amp;" for the request and is turned back
                            ' into "&" for display. Repeating this on an already restored name
                            ' changes nothing.
                            Ledger = Ledger.Replace("&amp;", "&")
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(2).Value = tblCol_ParentGroupName(g)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(3).Value = tblCol_VoucherNo(g)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(4).Value = tblCol_VoucherType(g)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(5).Value = tblCol_VoucherAmt(g)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(6).Value = tblCol_VoucherAmt1(g)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(7).Value = tblCol_NarrationExplode(g)

                        Catch ex As Exception

                        End Try
                    Next
                Next

            Catch ex As Exception
                ' Any failure while loading or reading this ledger's response records the ledger
                ' in NoRecord_All, and the loop moves on to the next ledger.
                NoRecord_All.Add(Ledger)
                Call EndProgressBar()
            End Try



        Next
        GFName = "Ledger_Voucher"
        ' An empty grid means no ledger produced a row. A single "No Records Found" sheet is
        ' written, its name is kept in LedgerVchSummary_Del, and the method returns before any of
        ' the sorting or lookup steps.
        If DGV_LedVch_Summary1.RowCount = 0 Then
            NoRecord_All.Add(Ledger)

            Dim s11 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetFileName1 As String = "All_LedgerVouchers"
            Try
                Dim NewSheetName As String = ListOfSheetNames(SheetFileName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = NewSheetName
                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()

                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Call EndProgressBar()
                LedgerVchSummary_Del = Globals.ThisAddIn.Application.ActiveSheet.Name
                Exit Sub
            Catch
            End Try

        Else

            Dim s1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetFileName1 As String = "All_LedgerVouchers"
            Try
                ' SheetFileName is set here from the base name through ListOfSheetNames, and the
                ' sort further down finds the sheet by this value.
                SheetFileName = ListOfSheetNames(SheetFileName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            LedgerVchSummary_Del = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try


            Dim J As Integer = 0
            For j = 0 To DGV_LedVch_Summary1.Columns.Count - 1
                ' Row 1 takes the grid's column header texts, so the data paste starts at row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_LedVch_Summary1.Columns.Item(j).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid body is copied without headers as Unicode text, then pasted into a
                ' range starting at A2. The range is as wide as the grid's column count (turned
                ' into a letter by ConvertToLetter) and ends at RowCount + 1 because of the header
                ' row. With 120 rows, it ends in row 121.
                DGV_LedVch_Summary1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary1.SelectAll()
                Dim dataOA As String = TryCast(DGV_LedVch_Summary1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                Clipboard.SetText(dataOA, TextDataFormat.UnicodeText)

                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary1.ColumnCount) & (DGV_LedVch_Summary1.RowCount + 1), misValue).Select()

                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' After autofit, any column wider than 80 is capped at 80, and that column gets
            ' wrapped text instead.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
        End If
        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
        Try
            Call HormoniseColName()
            Call HormoniseWorksheetName()
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try

        Try
            ' Column H holds the eighth grid column, the narration, and is removed from the sheet
            ' here.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
            ' F and G hold the debit and credit amounts written into grid cells 5 and 6.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.EntireRow.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try
        Try
            ' Rows whose column D is blank are deleted. SpecialCells throws when no blank cell
            ' exists, and the empty catch covers that case.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' The sort uses ledger name (B) first, then date (A). Dates were stored as yyyy-MM-dd,
            ' so when they stay text, ascending text order is also date order. A failure here
            ' shows a message, closes the form and ends the method.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End Try
        Call EndProgressBar()
        'Delete the xml file which uploaded in the XMLData.
        Try
            ' This removes the fallback XML file written when direct parsing failed.
            If File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try
        Call EndProgressBar()
        Try
            Call HormoniseColName()
            Call HormoniseWorksheetName()
        Catch ex As Exception

        End Try

        ' This assumes the grid's first eight columns are still in the order they were written,
        ' less the narration column. Removing D:E and then A leaves the ledger, account, debit and
        ' credit columns at the left.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

        Call EndProgressBar()
        Call Del_EmpCol()


        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
        LedgerVoucherSummaryClassify()


        ' The used-row count includes the header row, so it is also the last data row. The lookup
        ' formulas below are filled down to it.
        Dim LedgerRowCnt1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").select
            ' Columns D:E are cut and inserted before B. Two empty columns are then inserted at B
            ' and two at E to take the group names of the ledger and of the corresponding ledger.
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfLedgername"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfCorrLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfCorrLedgerName"

            'Fill parentgroup of ledger####
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
            ' This is an exact-match lookup (last argument 0) of column A's name in rows 2 to
            ' LedgersCnt of the sheet named in Deleted_ShtName1. It returns that sheet's second
            ' column here and its third column in C. With LedgersCnt = 50, the table is
            ' R2C1:R50C3.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LedgerRowCnt1 & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LedgerRowCnt1 & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
            ' The filled formulas are pasted back as values, so the results no longer depend on
            ' the lookup sheet.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            'Fill parentgroup of ledger####

            'Fill parentgroup of CorrLedger####
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            ' The same two lookups run on the corresponding-ledger name one column to the left,
            ' producing its parent in E and its primary group in F.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F2").Select
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & LedgerRowCnt1 & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & LedgerRowCnt1 & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            'Fill parentgroup of CorrLedger####

            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            ' The workbook is saved only if every step in this block succeeds. Any failure skips
            ' the save without a message.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The sheet named by LedgerVchSummary is selected and renamed through
        ' GlobalVariable1.ListOfSheetNames, using "LedgerVoucherSummary" as the base name.
        Globals.ThisAddIn.Application.Sheets(LedgerVchSummary & "").Select
        Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSheetNames("LedgerVoucherSummary")
    End Sub

End Class
