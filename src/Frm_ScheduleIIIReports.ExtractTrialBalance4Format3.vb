' Pulls a ledger-wise trial balance for the current financial year as XML and turns it into rows
' of the TrialBalances worksheet in the active workbook. The export request is built into the
' shared RequestXML field, and the reply is patched so every account has PRIMARYGROUP and PARENT
' tags, cleaned of entities, and parsed with XmlDocument. Account names and four amounts fill
' DGV_TBFormat3 by position. The grid is pasted through the clipboard onto a temporary worksheet,
' copied into TrialBalances from row 5, and then that sheet is deleted. Shared fields read or set
' on the way include FinancialCurrentStartDate, FinancialCurrentEndDate, pfFolderPath, GFName and
' DeleteShtName1.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Drawing
Imports PRISAREX_TAB
Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

    Private Sub ExtractTrialBalance4Format3()
        ' On success both settings come back on the last line, and the outer Catch also restores
        ' both. The early exits below also turn both settings back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Every exit path below calls EndProgressBar, so the bar started here is always closed
            ' again.
            Call GlobalVariable1.STartProgressBar()
            ' Rows from an earlier run are cleared so they never mix with the new reply.
            DGV_TBFormat3.Rows.Clear()
            Dim Ledger1 As String = Nothing
            RequestXML = Nothing
            Try
                ' The request asks for the Trial Balance report as XML with opening, closing and
                ' transaction columns. Its embedded TDL adds two fields at the start of each
                ' ledger line, tagged Parent and PrimaryGroup. It also makes the report
                ' ledger-wise, limited to the SVFROMDATE/SVTODATE range taken from the
                ' financial-year fields, which are concatenated in as they are.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>Yes</DSPShowOpening><DSPShowClosing>Yes</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>No</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineF:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineF"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypEField</ADD></LINE><FIELD NAME=""TypEField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$Parent:Ledger:#DSPDispName</SET><XMLTAG>Parent</XMLTAG></FIELD><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineG:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineG"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypFField</ADD></LINE><FIELD NAME=""TypFField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$_PrimaryGroup:Ledger:#DSPDispName</SET><XMLTAG>PrimaryGroup</XMLTAG></FIELD><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: IsLedgerWise :""Yes""</ADD><ADD>SET: SVFROMDATE:" & FinancialCurrentStartDate & "</ADD><ADD>SET: SVTODATE:" & FinancialCurrentEndDate & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Ledger1 = Nothing
                ' RequestXML has to be filled before this call; the reply text is kept in Ledger1
                ' for all later steps.
                Ledger1 = GlobalVariable1.Response_TallyRequest()
                ' Every question mark is stripped. If the reply is Nothing, Replace throws and the
                ' empty Catch keeps Ledger1 as Nothing, so the empty check further down stops the
                ' run.
                Try : Ledger1 = Ledger1.Replace("?", "") : Catch ex As Exception : End Try
                Try : Call GlobalVariable1.HttpReplace() : Catch ex As Exception : End Try
            Catch ex As Exception
                ' Only failures from building the request or from Response_TallyRequest reach
                ' here, because the two lines above swallow their own exceptions.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            Try
                Dim Ledger2 As String = Nothing
                Ledger2 = Ledger1
                ' CR/LF pairs are removed only from the copy used for the check. A response laid
                ' out as "<ENVELOPE>" + CRLF + " <DSPACCNAME>" therefore becomes exactly the
                ' CheckChar3 text.
                Ledger2 = Regex.Replace(Ledger2, vbCrLf, "")
                Dim CheckChar3 As String = "<ENVELOPE> <DSPACCNAME>"
                ' A DSPACCNAME directly after the root means the first account has no PRIMARYGROUP
                ' or PARENT tags. Empty placeholders are inserted after <ENVELOPE> so the per-tag
                ' lists built later keep one entry per account.
                If Ledger2.Contains(CheckChar3) Then
                    Try
                        Dim input = Ledger1
                        Dim pattern = New Regex("<ENVELOPE>", RegexOptions.Compiled)
                        Dim replacement = "<ENVELOPE><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT>"
                        Dim result As String = pattern.Replace(input, replacement)
                        Ledger1 = result
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            Try
                Dim Ledger2 As String = Nothing
                Ledger2 = Ledger1
                Ledger2 = Regex.Replace(Ledger2, vbCrLf, "")
                ' The same placeholder insertion is applied to later accounts, i.e. any DSPACCNAME
                ' that directly follows the previous account's DSPACCINFO.
                Dim CheckChar3 As String = "</DSPACCINFO> <DSPACCNAME>"
                If Ledger2.Contains(CheckChar3) Then
                    Try
                        ' Here the input is the CR/LF-stripped copy, so when this branch runs
                        ' Ledger1 also loses its line breaks. Regex.Replace rewrites every match,
                        ' not just the first.
                        Dim input = Ledger2
                        Dim pattern = New Regex(CheckChar3, RegexOptions.Compiled)
                        Dim replacement = "</DSPACCINFO><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT><DSPACCNAME>"
                        Dim result As String = pattern.Replace(input, replacement)
                        Ledger1 = result
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            ' For a String, "= Nothing" is also true for "", so an empty response exits here too.
            If Ledger1 = Nothing Then
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                Dim input = Ledger1
                ' Encoded CR/LF and &quot; entities are removed before parsing, so double quotes
                ' in ledger names are dropped.
                Dim pattern = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = pattern.Replace(input, "")
                Ledger1 = result
            Catch ex As Exception
            End Try
            ' Character code 5 is not allowed in XML 1.0, so it is turned into a space before
            ' loading; otherwise XmlDocument.Load would reject the text.
            Try : Ledger1 = Ledger1.Replace(Chr(5), " ") : Catch ex As Exception : End Try
            Try
                Dim Doc As XmlDocument = New XmlDocument
                Try
                    ' The cleaned text is parsed straight from memory first.
                    Doc.Load(New IO.StringReader(Ledger1))
                Catch ex As Exception
                    ' If the in-memory parse fails, GetNewXMLFile(Ledger1) is called and
                    ' test_Db.XML under pfFolderPath is loaded instead. A second failure falls to
                    ' this block's Catch, which reports it and exits.
                    Call GetNewXMLFile(Ledger1)
                    Doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim LedgerXSForArray As ArrayList = New ArrayList
                Dim LedgerXS As String = Nothing
                Dim LedgerPGForArray As ArrayList = New ArrayList
                Dim LedgerPG As String = Nothing
                Dim LedgerPRForArray As ArrayList = New ArrayList
                Dim LedgerPR As String = Nothing
                Dim Amount1ForArray As ArrayList = New ArrayList
                Dim Amount1 As String = Nothing
                Dim Amount2ForArray As ArrayList = New ArrayList
                Dim Amount2 As String = Nothing
                Dim Amount3ForArray As ArrayList = New ArrayList
                Dim Amount3 As String = Nothing
                Dim Amount4ForArray As ArrayList = New ArrayList
                Dim Amount4 As String = Nothing
                ' The absolute path matches the root only when it is named ENVELOPE. Any other
                ' root gives zero iterations, the grid stays empty, and the "No Records" branch
                ' below handles it.
                Dim LedgerROOT As XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each LedgerROOT1 As XmlNode In LedgerROOT
                    ' Each list below is built in document order from the root's direct children.
                    ' Values are matched across lists purely by index, not by which account
                    ' element they sit under.
                    Dim LedgerCount = LedgerROOT1.SelectNodes("DSPACCNAME/DSPDISPNAME")
                    For Each LedgerCount1 As XmlNode In LedgerCount
                        Try
                            LedgerXS = LedgerCount1.InnerText
                            If LedgerXS = "" Then
                                LedgerXSForArray.Add("")
                            Else
                                LedgerXSForArray.Add(LedgerXS)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim LedgerCount4 = LedgerROOT1.SelectNodes("PARENT")
                    For Each LedgerCount5 As XmlNode In LedgerCount4
                        Try
                            LedgerPR = LedgerCount5.InnerText
                            If LedgerPR = "" Then
                                LedgerPRForArray.Add("")
                            Else
                                LedgerPRForArray.Add(LedgerPR)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim LedgerCount2 = LedgerROOT1.SelectNodes("PRIMARYGROUP")
                    For Each LedgerCount3 As XmlNode In LedgerCount2
                        Try
                            LedgerPG = LedgerCount3.InnerText
                            If LedgerPG = "" Then
                                LedgerPGForArray.Add("")
                            Else
                                LedgerPGForArray.Add(LedgerPG)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    ' DSPOPAMTA, DSPDRAMTA, DSPCRAMTA and DSPCLAMTA values go into grid cells 1 to
                    ' 4 in that order.
                    Dim LedgerCount6 = LedgerROOT1.SelectNodes("DSPACCINFO/DSPOPAMT/DSPOPAMTA")
                    For Each LedgerCount7 As XmlNode In LedgerCount6
                        Try
                            Amount1 = LedgerCount7.InnerText
                            If Amount1 = "" Then
                                Amount1ForArray.Add("")
                            Else
                                Amount1ForArray.Add(Amount1)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim LedgerCount8 = LedgerROOT1.SelectNodes("DSPACCINFO/DSPDRAMT/DSPDRAMTA")
                    For Each LedgerCount9 As XmlNode In LedgerCount8
                        Try
                            Amount2 = LedgerCount9.InnerText
                            If Amount2 = "" Then
                                Amount2ForArray.Add("")
                            Else
                                Amount2ForArray.Add(Amount2)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim LedgerCount10 = LedgerROOT1.SelectNodes("DSPACCINFO/DSPCRAMT/DSPCRAMTA")
                    For Each LedgerCount11 As XmlNode In LedgerCount10
                        Try
                            Amount3 = LedgerCount11.InnerText
                            If Amount3 = "" Then
                                Amount3ForArray.Add("")
                            Else
                                Amount3ForArray.Add(Amount3)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim LedgerCount12 = LedgerROOT1.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each LedgerCount13 As XmlNode In LedgerCount12
                        Try
                            Amount4 = LedgerCount13.InnerText
                            If Amount4 = "" Then
                                Amount4ForArray.Add("")
                            Else
                                Amount4ForArray.Add(Amount4)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    ' One grid row is added per DSPDISPNAME node. When an amount list is shorter,
                    ' the ArrayList indexer throws, the empty Catch skips it, and the cell stays
                    ' blank. For example, with 3 names and 2 opening amounts, row 3 has no value
                    ' in cell 1.
                    For X = 0 To LedgerCount.Count - 1
                        DGV_TBFormat3.Rows.Add()
                        Try : DGV_TBFormat3.Rows(DGV_TBFormat3.RowCount - 1).Cells(0).Value = LedgerXSForArray(X) : Catch ex As Exception : End Try
                        Try : DGV_TBFormat3.Rows(DGV_TBFormat3.RowCount - 1).Cells(1).Value = Amount1ForArray(X) : Catch ex As Exception : End Try
                        Try : DGV_TBFormat3.Rows(DGV_TBFormat3.RowCount - 1).Cells(2).Value = Amount2ForArray(X) : Catch ex As Exception : End Try
                        Try : DGV_TBFormat3.Rows(DGV_TBFormat3.RowCount - 1).Cells(3).Value = Amount3ForArray(X) : Catch ex As Exception : End Try
                        Try : DGV_TBFormat3.Rows(DGV_TBFormat3.RowCount - 1).Cells(4).Value = Amount4ForArray(X) : Catch ex As Exception : End Try
                    Next
                Next
            Catch ex As Exception
                ' A parse or grid failure ends the run here, after the alert and screen settings
                ' are restored.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' The loop starts at 1, so column 0 (the account names) keeps its default
                ' alignment and only the amount columns are right-aligned.
                For i = 1 To DGV_TBFormat3.Columns.Count - 1
                    DGV_TBFormat3.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
            Catch ex As Exception
            End Try
            GFName = "Schedule3Report_CY"
            ' An empty grid ends the run before any worksheet is created.
            If DGV_TBFormat3.RowCount = 0 Then
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True : Globals.ThisAddIn.Application.ScreenUpdating = True : Exit Sub
            End If
            ' Worksheets.Add makes the new sheet active, so every later ActiveSheet reference up
            ' to the TrialBalances switch means this temporary sheet.
            Dim Temp = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FilNamGl As String = GFName
            Try
                ' DeleteShtName1 is assigned only when the rename succeeds. It is later used to
                ' reselect and delete this temporary sheet.
                Dim shtname As String = ListOfSheetNames(FilNamGl)
                Globals.ThisAddIn.Application.ActiveSheet.Name = shtname
                DeleteShtName1 = shtname
            Catch
            End Try
            Try : Call GlobalVariable1.Delimiters() : Catch ex As Exception : End Try
            For i = 0 To DGV_TBFormat3.Columns.Count - 1
                ' Excel cells are 1-based, so grid column i becomes worksheet column i + 1 in
                ' header row 1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_TBFormat3.Columns(i).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Without header text, the clipboard holds only the data rows as tab-separated
                ' Unicode text, which Paste spreads across cells. This replaces whatever the user
                ' had on the clipboard.
                DGV_TBFormat3.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_TBFormat3.SelectAll()
                Dim sClipBoardString As String = TryCast(DGV_TBFormat3.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(sClipBoardString, TextDataFormat.UnicodeText)
                ' The target starts at row 2 below the headers, so 10 grid rows end at row 11
                ' (RowCount + 1).
                .Range("A2:" & ConvertToLetter(DGV_TBFormat3.ColumnCount) & DGV_TBFormat3.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            Call releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:E").Select()
            ' Columns B to E hold the four amount columns pasted from the grid.
            Globals.ThisAddIn.Application.Selection.NumberFormat = "_($* #,##0.00_);_($* (#,##0.00);_($* ""-""??_);_(@_)"
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                Dim LastRow As Integer = 0
                ' The used range starts at row 1 (the headers), so its row count is the last data
                ' row. With 10 accounts, LastRow is 11 and A2:A11 holds the names.
                LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow & "").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' This needs a sheet named TrialBalances in the active workbook. If it is missing,
                ' the exception is rethrown below and reported by the outer Catch.
                Globals.ThisAddIn.Application.Sheets("TrialBalances").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B5").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False
                Try
                    ' The temporary sheet is selected again because Range.Select works only on the
                    ' active sheet.
                    Globals.ThisAddIn.Application.Sheets(DeleteShtName1 & "").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E" & LastRow & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Sheets("TrialBalances").Select()
                    ' The four amount columns B:E land in D:G of TrialBalances, next to the names
                    ' pasted at B5.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D5").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.CutCopyMode = False
                Catch ex As Exception
                End Try
                Try
                    ' Source row 2 maps to row 5, three rows lower, so the last pasted row is
                    ' LastRow + 3. For example, 11 + 3 = 14.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B5:B" & LastRow + 3 & "").Select()
                    With Globals.ThisAddIn.Application.Selection.Font
                        .Name = "Calibri"
                        .Size = 11
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
                        .ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorLight1
                        .TintAndShade = 0
                        .ThemeFont = Microsoft.Office.Interop.Excel.XlThemeFont.xlThemeFontMinor
                    End With
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("D5:G" & LastRow + 3 & "").Select()
                With Globals.ThisAddIn.Application.Selection.Font
                    .Name = "Calibri"
                    .Size = 11
                    .Strikethrough = False
                    .Superscript = False
                    .Subscript = False
                    .OutlineFont = False
                    .Shadow = False
                    .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
                    .ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorLight1
                    .TintAndShade = 0
                    .ThemeFont = Microsoft.Office.Interop.Excel.XlThemeFont.xlThemeFontMinor
                End With
                Dim Lstrw As Integer = 0
                ' The fill end is measured on TrialBalances after the paste, so it grows with the
                ' number of pasted rows.
                Lstrw = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C5").Select()
                    ' AutoFill extends whatever C5 holds down to the fill end, and the next block
                    ' does the same for H5, so each pasted row gets its own copy.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C5:C" & Lstrw & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("H5").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("H5:H" & Lstrw & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
                ' Throw rethrows to the outer Catch with the original stack, which restores the
                ' settings and shows the message.
                Throw
            End Try
            ' Alerts are kept off so Excel deletes the temporary sheet without asking for
            ' confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(DeleteShtName1 & "").Delete()
            ' A sheet named BS must exist; otherwise the outer Catch reports the error and the
            ' success message is skipped.
            Globals.ThisAddIn.Application.Sheets("BS").Select()
            Call EndProgressBar()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any failure that is not handled above ends here; the settings are restored before
            ' the message is shown.
            Call EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True : Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call EndProgressBar()
            Exit Sub
        End Try
        ' The form is closed right after the success message, and the Excel settings are switched
        ' back on only after that.
        MessageBox.Show("Current Year Schedule-III Reports Generated Successfully.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True : Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
