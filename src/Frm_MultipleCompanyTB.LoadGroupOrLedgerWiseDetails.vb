' Builds trial balance worksheets in Excel for several companies picked in a checked list box. For
' each checked company it builds an XML export request from the grouped or ledger-wise option and
' the two date pickers, and takes the reply from Response_TallyRequest. It parses the paired
' account-name and account-info nodes into Dgv_TrailBalance. It then copies that grid through the
' clipboard into a new worksheet named for the company, formats it, and deletes the column pairs
' the user left unticked. The grid and form-level fields such as RequestXML, ary and TB_ShtName
' are shared by every iteration, so each company clears the grid first and appends to the name
' lists. After the loop the active workbook is saved, the optional append, consolidate and
' index-sheet steps run, and the form closes with Excel's screen updating and alerts switched back
' on.
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports System.Threading

Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

    Protected Sub LoadGroupOrLedgerWiseDetails()
        ' Screen updating and alerts stay off for the whole multi-company run and are switched
        ' back on only at the very end. Some error paths switch screen updating back on earlier.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Holds the display text of each checked company, in list order. If nothing is checked,
        ' the company loop does not run and control goes straight to the save and post-processing
        ' steps below.
        Dim aList As New ArrayList
        For iAdd As Integer = 0 To Clb_ListOfCompanies.Items.Count - 1
            If Clb_ListOfCompanies.GetItemChecked(iAdd) = True Then
                aList.Add(Clb_ListOfCompanies.Items(iAdd).ToString)
            Else : End If
        Next
#Region "OtherThanCustomer"
        ' Each pass handles one company from start to finish: request, parse, log, then sheet
        ' export. A failure inside a pass is usually caught so that the next company still runs.
        ' The exception is a failure while building or sending the request, which exits the whole
        ' method.
        For iaListCnt As Integer = 0 To aList.Count - 1
            ' Pauses three seconds before every company's request, including the first one.
            Thread.Sleep(3000)
            'Getting TB
            Dim strcompany As String = Nothing
            ' This text goes, trimmed, into SVCURRENTCOMPANY. Later, with hyphens changed, it also
            ' becomes the basis of the sheet name.
            strcompany = aList.Item(iaListCnt).ToString

            'truncate the Dataviewgrid
            Dgv_TrailBalance.Rows.Clear()
            '--------------
            'Generate Request TallyXML for Trial Balance

            Dim Response_TrialBalance As String = Nothing

            ' Cleared so that an earlier company's request can never be resent. If neither report
            ' option is checked, RequestXML stays Nothing when Response_TallyRequest is called.
            RequestXML = Nothing
            Try

                ' Called before the request is built, so the progress message shows for the whole
                ' fetch. EndProgressBar closes it on every exit path below.
                StartMTBMsg1()
                ' The grouped request keeps EXPLODEFLAG at No. Both request forms ask for opening
                ' balances, transactions and percentages. Dates go in as day/month/year without
                ' zero padding, wrapped in literal double quotes (Chr(34)). For example, day 5 of
                ' month 4 is sent as "5/4/" followed by the four-digit year.
                If Rb_Grouped.Checked = True Then
                    RequestXML = "<ENVELOPE>" & _
                                "<HEADER>" & _
                                 "<VERSION>1</VERSION>" & _
                                 "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                 "<TYPE>Data</TYPE>" & _
                                 "<ID>Trial Balance</ID>" & _
                                "</HEADER>" & _
                                      "<BODY>" & _
                                     "<DESC>" & _
                                      "<STATICVARIABLES>" & _
                                      "<SVFROMDATE TYPE=""Date"">" & Chr(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & Chr(34) & "</SVFROMDATE>" & _
                                      "<SVTODATE TYPE=""Date"">" & Chr(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & Chr(34) & "</SVTODATE>" & _
                                      "<SYSTEM TYPE=""FORMULAE"" NAME=""ofSpecificVchs"">  </SYSTEM>" & _
                                     "<SVCURRENTCOMPANY>" & Trim(strcompany) & "</SVCURRENTCOMPANY>" & _
                              "<EXPLODEFLAG>No</EXPLODEFLAG>" & _
                               "<DSPShowOpening>Yes</DSPShowOpening>" & _
                                   "<DSPShowTrans>Yes</DSPShowTrans>" & _
                                "<DSPShowPerc>Yes</DSPShowPerc>" & _
                               "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                      "</STATICVARIABLES>" & _
                           "</DESC>" & _
                       "</BODY>" & _
                  "</ENVELOPE>"
                ElseIf Rb_LedgerWise.Checked = True Then

                    ' The ledger-wise request sends the same static variables plus DSPShowNett No.
                    ' It also sends an inline TDL message that modifies the TrialBalance report to
                    ' set IsLedgerWise to Yes, so the reply lists ledgers instead of groups.
                    RequestXML = "<ENVELOPE>" & _
                             "<HEADER>" & _
                              "<VERSION>1</VERSION>" & _
                              "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                              "<TYPE>Data</TYPE>" & _
                              "<ID>Trial Balance</ID>" & _
                             "</HEADER>" & _
                   "<BODY>" & _
                  "<DESC>" & _
                   "<STATICVARIABLES>" & _
                   "<SVFROMDATE TYPE=""Date"">" & Chr(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & Chr(34) & "</SVFROMDATE>" & _
                   "<SVTODATE TYPE=""Date"">" & Chr(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & Chr(34) & "</SVTODATE>" & _
                   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                  "<SVCURRENTCOMPANY>" & Trim(strcompany) & "</SVCURRENTCOMPANY>" & _
                     "<DSPShowNett>No</DSPShowNett>" & _
                "<DSPShowOpening>Yes</DSPShowOpening>" & _
                "<DSPShowTrans>Yes</DSPShowTrans>" & _
                "<DSPShowPerc>Yes</DSPShowPerc>" & _
                "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
                "</STATICVARIABLES>" & _
                      "<TDL>" & _
                      "<TDLMESSAGE>" & _
                      "<REPORT NAME=""TrialBalance"" ISMODIFY=""Yes"">" & _
                      "<ADD>  SET: IsLedgerWise :""Yes""</ADD>" & _
                      "</REPORT>" & _
                      "</TDLMESSAGE>" & _
                                         "</TDL>" & _
                    "</DESC>" & _
                "</BODY>" & _
            "</ENVELOPE>"

                End If

                Response_TrialBalance = Nothing
                ' Response_TallyRequest is called with no arguments. The request therefore has to
                ' be in the RequestXML field before this call, and its return value is taken as
                ' the reply text.
                Response_TrialBalance = Response_TallyRequest()

                Try
                    ' Every question mark is removed from the reply before parsing. If the reply
                    ' is Nothing, Replace throws and the empty catch swallows the error, leaving
                    ' the reply Nothing for the empty check below.
                    Response_TrialBalance = Response_TrialBalance.Replace(Chr(63), "")
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace is called on the success path here and again after the outer
                    ' Try, so on success it runs twice per company.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch exa As Exception
                ' Any other error while building the request or getting the reply shows the
                ' message and leaves the method at once. The remaining companies and the save,
                ' append, consolidate and index steps do not run, and alerts are not switched back
                ' on here.
                HttpReplace()

                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(exa.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' For VB strings, Nothing and "" compare equal, so both tests match an empty response.
            ' This company is then skipped, and the run goes on with the next one.
            If Response_TrialBalance = vbNullString Or Response_TrialBalance = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Continue For
            End If


            Try
                ' Control character 5 is replaced by a space before loading. The XmlDocument
                ' loader rejects that character in element text.
                Response_TrialBalance = Response_TrialBalance.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmldoc As New System.Xml.XmlDocument
                ' The reply is parsed from a StringReader, so no file is involved. Malformed XML
                ' throws into the outer catch for this company, which shows the error and moves on
                ' to the next company.
                xmldoc.Load(New IO.StringReader(Response_TrialBalance))
                ' An absolute path from the root yields at most one node, and only when the root
                ' element is ENVELOPE. The account nodes are read as direct children of it.
                Dim nodes As System.Xml.XmlNodeList = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim strlName As String = ""
                Dim stramount As String = ""
                Dim strextra As String = ""

                For Each node As System.Xml.XmlNode In nodes

                    ' inti is the position of the current DSPACCNAME node among its siblings. It
                    ' is used to pick the DSPACCINFO sibling at the same position, because the
                    ' reply lists names and amounts as parallel sequences rather than nesting
                    ' them.
                    Dim inti As Integer = 0

                    For Each nodeA As System.Xml.XmlNode In node.SelectNodes("DSPACCNAME")

                        strlName = ""
                        Try
                            ' If DSPDISPNAME is missing, SelectSingleNode returns Nothing and
                            ' InnerText throws. The catch leaves the name empty, and the row is
                            ' still written.
                            strlName = nodeA.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Dim j As Integer = 0
                        Try
                            ' This walks every DSPACCINFO sibling but acts only on the one whose
                            ' index equals inti. Every other index just advances j. For example,
                            ' the third name (inti = 2) skips info nodes 0 and 1, writes one row
                            ' from node 2, then skips the rest. Each name therefore produces at
                            ' most one row.
                            For Each nodeV As System.Xml.XmlNode In node.SelectNodes("DSPACCINFO")

                                If Not inti = j Then
                                    j = j + 1
                                    Continue For
                                End If
                                Dim stropbla As String = Nothing
                                Dim strclosingAmt As String = Nothing
                                Dim strDrAmt As String = Nothing
                                Dim perDrAmt As String = Nothing
                                Dim strCrAmt As String = Nothing
                                Dim PerCrAmt As String = Nothing

                                ' Each amount is read in its own Try, so one missing child node
                                ' leaves only that value Nothing and the other values are still
                                ' read.
                                Try
                                    stropbla = nodeV.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    strDrAmt = nodeV.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    perDrAmt = nodeV.SelectSingleNode("DSPDRAMT/DSPPERC").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    strCrAmt = nodeV.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    PerCrAmt = nodeV.SelectSingleNode("DSPCRAMT/DSPPERC").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    strclosingAmt = nodeV.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                Dgv_TrailBalance.Rows.Add()

                                Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(0).Value = strlName
                                ' The opening balance is split by its sign. A value containing
                                ' "-", such as "-1500.00", goes into cell 1 as "1500.00". Any
                                ' other value, Nothing included, goes into cell 2 unchanged.
                                If stropbla IsNot Nothing AndAlso stropbla.Contains("-") Then
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(1).Value = stropbla.Replace("-", "")
                                Else
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(2).Value = stropbla
                                End If

                                ' The minus sign is removed from the debit transaction amount. The
                                ' credit amount and both percentages are stored exactly as
                                ' received.
                                Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(3).Value = strDrAmt.Replace("-", "")

                                Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(4).Value = perDrAmt

                                Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = strCrAmt

                                Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(6).Value = PerCrAmt
                                ' A row with no closing amount (Nothing or empty) is blanked in
                                ' every cell, including the name. The sheet export later deletes
                                ' rows whose column A is blank, so such accounts never reach the
                                ' worksheet.
                                If strclosingAmt = vbNullString Then
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(0).Value = ""
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(1).Value = ""
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(2).Value = ""
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(3).Value = ""
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(4).Value = ""
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = ""
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(6).Value = ""
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(7).Value = ""
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(8).Value = ""
                                Else
                                    ' The closing balance is split by sign like the opening
                                    ' balance. Negative values go into cell 7 with the "-"
                                    ' removed, and others go into cell 8.
                                    If strclosingAmt.Contains("-") Then
                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(7).Value = strclosingAmt.Replace("-", "")
                                    Else
                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(8).Value = strclosingAmt
                                    End If
                                End If
                                j = j + 1
                            Next
                        Catch ex As Exception
                        End Try
                        ' This advances to the next name position whether or not a matching info
                        ' node was found or an exception ended the inner walk. This keeps names
                        ' and info nodes aligned by index.
                        inti = inti + 1
                    Next
                Next

                ' Starts at 1, so only the account-name column keeps its default alignment and
                ' every amount column is right-aligned.
                For i1 As Integer = 1 To Dgv_TrailBalance.Columns.Count - 1
                    Dgv_TrailBalance.Columns(i1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                ' GFName and the ALg and ActivityLog fields are shared state read by
                ' TCAAT_AddTo_Table. They must all be filled before that call, which is made once
                ' per company with the argument 1.
                GFName = "TrialBalance_OpTr"
                Try
                    GetCompanyName()
                Catch ex As Exception
                End Try
                ALgReActualFuncName = GFName
                ' gReFirstFld and gReSecFld are copied as they stand after GetCompanyName has run,
                ' which may have set them.
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld


                Try
                    ' Each workbook property is read in its own Try. If there is no active
                    ' workbook or sheet, only that field keeps its earlier value and logging still
                    ' goes ahead.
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

                ALgReintFld = "For Multiple Companies"
                TCAAT_AddTo_Table(1)


                ' A company with no rows gets no sheet, and the run goes on with the next company.
                If Dgv_TrailBalance.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Continue For
                End If


                'Export to excel
                Try

                    ' This applies only when the active-workbook option is checked and the active
                    ' workbook's full name contains a path separator, meaning it has a saved
                    ' location. In that case a fresh workbook is added and becomes active, so the
                    ' company sheets go there instead.
                    If Rb_ActiveWorkbook.Checked = True Then
                        If (Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/")) = True Then
                            Globals.ThisAddIn.Application.Workbooks.Add()
                        Else
                        End If
                    End If
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    'First sheet Trial balance
                    Dim wsh As Object
                    ' The new sheet is added after the currently active sheet and becomes the
                    ' active sheet. Every ActiveSheet call that follows therefore works on this
                    ' company's sheet, and the company sheets appear in selection order.
                    wsh = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Try
                        ' Hyphens in the company name are changed to underscores before the name
                        ' is passed to ListOfSheetNames. The value returned is what the sheet is
                        ' actually named.
                        strcompany = strcompany.Replace("-", "_")
                        Dim localtemp As String
                        localtemp = strcompany
                        Dim sheetname As String = ListOfSheetNames(localtemp)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                        ' ary collects the sheet names as Excel reports them, in creation order.
                        ' TB_ShtName concatenates the names with hyphens turned into spaces. Both
                        ' keep growing across companies and are not reset in this method.
                        ary.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                        TB_ShtName = TB_ShtName + sheetname
                        TB_ShtName = TB_ShtName.Replace("-", " ")
                    Catch ex As Exception
                        ' This runs if naming the sheet fails. It retries with the first 20
                        ' characters plus the 1-based company position, so the third company
                        ' becomes the first 20 characters followed by "3". Excel limits sheet
                        ' names to 31 characters. A shorter name is kept whole.
                        strcompany = strcompany.Replace("-", "_")
                        Dim localtemp As String
                        localtemp = strcompany
                        ' Math.Min keeps Substring valid for names shorter than 20 characters.
                        localtemp = localtemp.Substring(0, Math.Min(20, localtemp.Length)) & CStr(iaListCnt + 1)

                        Dim sheetname As String = ListOfSheetNames(localtemp)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                        ary.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                        TB_ShtName = TB_ShtName + sheetname
                        TB_ShtName = TB_ShtName.Replace("-", " ")
                    End Try

                    Try
                        ' Delimiters is run after naming and before any cell is written, and any
                        ' error from it is ignored.
                        Delimiters()
                    Catch exb As Exception

                    End Try
                    For i3 As Integer = 0 To Dgv_TrailBalance.Columns.Count - 1
                        ' The grid's column header texts become row 1 of the sheet. The
                        ' column-deletion loops further down look for headers in this row.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i3 + 1) = Dgv_TrailBalance.Columns(i3).HeaderText.ToString
                    Next i3
                    Dim oSheet = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = Missing.Value
                    With oSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        ' The copy leaves out header text because row 1 already holds the headers,
                        ' so the data starts at A2.
                        Dgv_TrailBalance.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                        Dgv_TrailBalance.SelectAll()

                        ' SelectAll plus GetClipboardContent gives tab-separated Unicode text of
                        ' every grid row. That text is put on the system clipboard and then pasted
                        ' into Excel in one step instead of being written cell by cell.
                        Dim strclipboardData As String = TryCast(Dgv_TrailBalance.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(strclipboardData, TextDataFormat.UnicodeText)
                        ' The target range spans one row per grid row, starting at row 2. For
                        ' example, 40 grid rows paste into rows 2 to 41. The end column letter
                        ' comes from ConvertToLetter applied to the grid's column count.
                        .Range("A2:" & ConvertToLetter(Dgv_TrailBalance.ColumnCount) & CStr(Dgv_TrailBalance.RowCount + 1), misValue).Select()
                        .Paste()
                        ' The clipboard is emptied after the paste, so whatever the user had
                        ' copied before the run is not restored.
                        Clipboard.Clear()
                    End With
                    ' releaseObject1 is given the COM sheet reference held in oSheet, and the
                    ' sheet is reached through ActiveSheet again afterwards.
                    releaseObject1(oSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    'Freeze Header Row
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    ' Selecting row 2 before setting FreezePanes is what fixes the freeze line
                    ' below the header row. Selecting A1 afterwards moves the cursor back to the
                    ' top.
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    'Bold the Header
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ' After autofit, any column wider than 80 is cut back to 80, so a long account
                    ' name cannot make its column very wide. Columns are counted from the used
                    ' range, which starts at column A.
                    For coli As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, coli + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, coli + 1).select()
                    Next coli
                    Try

                        ' Selecting B2:I2 and widening the selection to whole columns right-aligns
                        ' columns B to I. This undoes the left alignment set on the used range a
                        ' few lines above for the amount columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:I2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    Try

                        ' This deletes every row whose column A is blank, which removes the rows
                        ' blanked earlier for a missing closing amount. SpecialCells throws when
                        ' there are no blank cells, and the empty catch makes that case harmless.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception
                    End Try
                    'Formating



                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").EntireColumn.Select()

                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()

                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").EntireColumn.Select()

                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.Range("A1", Missing.Value).Select()
                        ' AutoFilter is switched on with A1 selected, so Excel takes the filter
                        ' range from the current region around the header row.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    ' This block and the three after it share one pattern. When a "Show" box is
                    ' unticked, the header row is scanned from column 50 down to column 1 and each
                    ' column whose header matches is deleted. Scanning right to left means a
                    ' deletion only shifts columns already checked. For example, if columns 2 and
                    ' 3 both match, deleting 3 first leaves 2 where it was.
                    If Chk_ShowOpBal.Checked Then
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells.Select()
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            For cnti As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnti).Value = "Opening_Debit" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cnti).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnti).Value = "Opening_Credit" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cnti).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                    ' The closing balance columns are removed by header text, "Closing_Debit" and
                    ' "Closing_Credit", when Chk_ShowClBal is unticked.
                    If Chk_ShowClBal.Checked Then
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells.Select()
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            For cnti As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnti).Value = "Closing_Debit" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cnti).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnti).Value = "Closing_Credit" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cnti).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                    ' The transaction amount columns, "Trans_Debit" and "Trans_Credit", are
                    ' removed when Chk_ShowTrans is unticked.
                    If Chk_ShowTrans.Checked Then
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells.Select()
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            For cnti As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnti).Value = "Trans_Debit" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cnti).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnti).Value = "Trans_Credit" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cnti).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                    ' The percentage columns, "Trans_Debit_Perc" and "Trans_Credit_Perc", are
                    ' removed when Chk_ShowPerc is unticked.
                    If Chk_ShowPerc.Checked Then
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells.Select()
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            For cnti As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnti).Value = "Trans_Debit_Perc" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cnti).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnti).Value = "Trans_Credit_Perc" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cnti).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                    End If

                Catch ex As Exception
                    ' An export error shows its message but does not skip the next steps.
                    ' FreezeHeaderRow and EndProgressBar still run for this company, and the loop
                    ' goes on.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                FreezeHeaderRow()
                EndProgressBar()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
                ' This catches errors from parsing, logging or the steps after export for this
                ' company. The loop then goes on with the next company.
                MessageBox.Show(ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            ' EndProgressBar is called once more at the end of every pass, including passes that
            ' have already called it on an earlier branch.
            EndProgressBar()
        Next
#End Region


#Region "Customer"

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' The active workbook is saved before any append, consolidate or index step changes it.
        ' This save happens even when no company produced a sheet.
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        Try
            If Chk_Append.Checked Then
                appendws()
                Try

                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:E").EntireColumn.Select()

                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()

                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:J").EntireColumn.Select()

                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                'AddFilter
                Try
                    Globals.ThisAddIn.Application.Range("A1", Missing.Value).Select()
                    ' Filtering and the harmonising calls are repeated here because the sheet
                    ' active after appending is not one of the per-company sheets formatted in the
                    ' loop.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        'Consolidate
        Try
            If chk_Consolidate.Checked Then
                ' Consolidate runs after the optional append and before blank sheets are removed.
                ' Any error from it is ignored.
                Consolidate()
            End If
        Catch ex As Exception

        End Try
        ' DeleteBlankWorksheets is called on the active workbook outside any Try, so an error here
        ' reaches the caller. In that case the form is not closed, and screen updating and alerts
        ' stay off.
        DeleteBlankWorksheets(Globals.ThisAddIn.Application.ActiveWorkbook)
        'At last Index Sheet to be generated

        Try
            If Chk_IndexSheet.Checked = True Then
                Dim strname3 As String = Nothing
                strname3 = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' The index sheet is built only when its box is ticked and the active sheet is not
                ' named "Sheet1".
                If strname3 = "Sheet1" Then
                Else
                    IndexSheet()
                End If
            End If
        Catch ex As Exception

        End Try
        ' The form is closed before Excel's screen updating and alerts are switched back on. Both
        ' lines still run after Close because the method carries on to its end.
        Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
#End Region
    End Sub

End Class
