' Builds the current-year Schedule III workbook from a ledger-wise trial balance pulled as XML
' from the accounting server. The handler sends a request, cleans the reply into loadable XML, and
' reads each ledger's name, parent, primary group and debit and credit closing amounts into
' Dgv_TrailBalance. It copies that grid through the clipboard onto a temporary sheet, and from
' there into the template's TB_CY sheet. It then fills the template formulas down, refreshes the
' pivot tables for the chosen format and deletes the temporary sheet. Template names such as
' "TB_CY", "TBPivot" and "BS" must already exist in the active workbook.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Management
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole current-year report in one pass, and every failure ends in a message box
    ''' rather than an exception. Most steps sit in their own Try blocks with empty handlers, so a
    ''' failed step is skipped and the run carries on with whatever state it left.
    ''' </summary>
    Private Sub Btn_CurrentFinancialYear_Click(sender As Object, e As EventArgs) Handles Btn_CurrentFinancialYear.Click

        ' Alerts and screen updating stay off for the whole run and are turned back on after the
        ' form closes, or at an early exit.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            ' Any error here is ignored, so the report still runs with whatever company and master
            ' data were already loaded.
            Load_CompanyDetailsAndMasterData()

        Catch ex As Exception

        End Try

        Try

            ' Format 3 has its own extraction routine and skips everything below. If nothing is
            ' selected, ToString throws, the empty handler swallows it, and the standard path runs
            ' instead.
            If Cbo_SelectTemplates.SelectedItem.ToString = "Format 3" Then

                ExtractTrialBalance4Format3()

                Exit Sub

            End If

        Catch ex As Exception

        End Try

        '=====================================================================================================================3

        Try
            STartProgressBar()

            ' Clearing first keeps a second click from appending a new run's rows to the previous
            ' ones.
            Dgv_TrailBalance.Rows.Clear()

            Dim Str As String = Nothing

            RequestXML = Nothing

            ' The request asks for a ledger-wise trial balance with closing balances only, between
            ' the current-year start and end values, and adds two TDL fields that put each
            ' ledger's Parent and PrimaryGroup at the start of its line. RequestXML is a
            ' form-level field, and it is assigned before Response_TallyRequest, which takes no
            ' arguments, is called.
            Try

                '================================== Trial Balance Report ========================================================================

                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>No</DSPShowOpening><DSPShowClosing>Yes</DSPShowClosing><DSPShowTrans>No</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>No</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineF:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineF"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypEField</ADD></LINE><FIELD NAME=""TypEField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$Parent:Ledger:#DSPDispName</SET><XMLTAG>Parent</XMLTAG></FIELD><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineG:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineG"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypFField</ADD></LINE><FIELD NAME=""TypFField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$_PrimaryGroup:Ledger:#DSPDispName</SET><XMLTAG>PrimaryGroup</XMLTAG></FIELD><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: IsLedgerWise :""Yes""</ADD><ADD>SET: SVFROMDATE:" & FinancialCurrentStartDate & "</ADD><ADD>SET: SVTODATE:" & FinancialCurrentEndDate & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                '===========================================================================================================================================

                Str = Nothing

                ' Errors while sending or receiving go to the handler below, which restores Excel,
                ' reports a connection error and exits.
                Str = Response_TallyRequest()

                Try

                    ' Every question mark is removed from the reply, including any inside ledger
                    ' names.
                    Str = Str.Replace("?", "")

                Catch ex As Exception

                End Try

                Try

                    HttpReplace()

                Catch ex As Exception

                End Try

            Catch ea As Exception

                ' This path restores screen updating and alerts itself, because it leaves through
                ' Exit Sub.
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True

                Globals.ThisAddIn.Application.DisplayAlerts = True

                Dim result1 As Integer = MessageBox.Show("Error in Tally Connection: " & ea.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub

            End Try

            'TB--------------------------------
            Try

                HttpReplace()


            Catch ew As Exception


            End Try

            ' The TDL fields are added only for ledger lines, so group lines come back without
            ' PARENT or PRIMARYGROUP tags. The two blocks below insert empty pairs so that each
            ' DSPACCNAME gets one PARENT and one PRIMARYGROUP, and the lists built later stay
            ' aligned by position.
            Try
                Dim T1 As String = Nothing

                T1 = Str

                ' Remove carriage returns/new lines from XML string.

                T1 = Regex.Replace(T1, vbCrLf, "")

                Dim expressionT1 As String = "<ENVELOPE> <DSPACCNAME>"

                ' The check runs on the copy with CRLF removed, but the replacement runs on the
                ' untouched Str, so line breaks are still present afterwards. Because the pattern
                ' is plain "<ENVELOPE>", empty tags are inserted right after the root opening tag
                ' for the first entry.
                If T1.Contains(expressionT1) Then

                    Try

                        Dim input As String = Str

                        Dim expression As Regex = New Regex("<ENVELOPE>", RegexOptions.Compiled)

                        Dim Replacement As String = "<ENVELOPE><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT>"

                        Dim repl As String = expression.Replace(input, Replacement)

                        Str = repl

                    Catch ex As Exception

                    End Try

                End If

            Catch ea As Exception

            End Try

            Try

                Dim x As String = Nothing

                x = Str

                ' Remove carriage returns/new lines from XML string.

                x = Regex.Replace(x, vbCrLf, "")

                Dim expression1 As String = "</DSPACCINFO> <DSPACCNAME>"

                ' Here Str is replaced by the CRLF-free copy only when the pattern is found. For
                ' example, "...</DSPACCINFO> <DSPACCNAME>" becomes
                ' "...</DSPACCINFO><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT><DSPACCNAME>", so
                ' the next account gets empty group values. If the pattern is absent, Str keeps
                ' its line breaks.
                If x.Contains(expression1) Then

                    Try

                        Dim input As String = x

                        Dim expression As Regex = New Regex("</DSPACCINFO> <DSPACCNAME>", RegexOptions.Compiled)

                        Dim Replacement As String = "</DSPACCINFO><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT><DSPACCNAME>"

                        Dim repl As String = expression.Replace(input, Replacement)

                        Str = repl

                    Catch ex As Exception


                    End Try

                End If

            Catch ex As Exception


            End Try

            ' In VB a String equal to Nothing is also true for "", so an empty reply ends here
            ' with the no-records message.
            If Str = Nothing Then

                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True

                Globals.ThisAddIn.Application.DisplayAlerts = True

                Dim result1 As Integer = MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub

            End If

            Try

                Dim input As String = Str

                ' Encoded line breaks and &quot; entities are dropped, so quotes disappear from
                ' names.
                Dim expression As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                Dim repl As String = expression.Replace(input, "")

                Str = repl

            Catch ex As Exception

            End Try

            Try

                ' Character 5 is a control character that XML 1.0 does not allow, so a space is
                ' put in its place before parsing.
                Str = Str.Replace(Chr(5), " ")

            Catch ex As Exception


            End Try

            Try

                Dim doc As XmlDocument = New XmlDocument()

                Try

                    ' If the string will not parse, it is handed to GetNewXMLFile, and a fixed
                    ' file under pfFolderPath is loaded in its place. A failure there falls
                    ' through to the handler below, which warns and exits.
                    doc.Load(New StringReader(Str))

                Catch ex As Exception

                    GetNewXMLFile(Str)

                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                ' The lists are filled independently, and row i of the grid takes item i of each
                ' one. Correct rows therefore depend on the placeholder insertion above, which
                ' gives one entry per account in every list.
                Dim T_BalanceAmt As ArrayList = New ArrayList()

                Dim DVal As String = Nothing

                Dim DOpeningBalanceAMount As ArrayList = New ArrayList()

                Dim DVal2 As String = Nothing

                Dim DPrimaryGroup As ArrayList = New ArrayList()

                Dim DVal3 As String = Nothing

                Dim DPGroup As ArrayList = New ArrayList()

                Dim DVal4 As String = Nothing

                Dim DClosingAMount As ArrayList = New ArrayList()

                Dim DVal5 As String = Nothing

                Dim DClosingAMount1 As ArrayList = New ArrayList()

                Dim DVal6 As String = Nothing


                ' The document has a single ENVELOPE root, so this outer loop runs once, and all
                ' paths below are relative to it.
                Dim nodes1 As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each node1 As XmlNode In nodes1

                    ' Account display names go to column 0. Empty text is stored as "" so that
                    ' positions stay in step with the other lists.
                    Dim nodes As XmlNodeList = node1.SelectNodes("DSPACCNAME/DSPDISPNAME")

                    For Each node As XmlNode In nodes

                        Try

                            DVal = node.InnerText

                            If DVal = "" Then

                                T_BalanceAmt.Add("")

                            Else

                                T_BalanceAmt.Add(DVal)

                            End If

                        Catch ex As Exception

                        End Try

                    Next

                    ' PARENT values, real or the inserted empty placeholders, go to column 1 and
                    ' PRIMARYGROUP values to column 2.
                    Dim nodes2 As XmlNodeList = node1.SelectNodes("PARENT")

                    For Each node As XmlNode In nodes2

                        Try

                            DVal3 = node.InnerText

                            If DVal3 = "" Then

                                DPrimaryGroup.Add("")

                            Else

                                DPrimaryGroup.Add(DVal3)

                            End If

                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodes3 As XmlNodeList = node1.SelectNodes("PRIMARYGROUP")

                    For Each node As XmlNode In nodes3

                        Try

                            DVal4 = node.InnerText

                            If DVal4 = "" Then

                                DPGroup.Add("")

                            Else

                                DPGroup.Add(DVal4)

                            End If

                        Catch ex As Exception

                        End Try

                    Next

                    ' Despite its name, DOpeningBalanceAMount collects the debit closing amounts
                    ' (DSPCLDRAMTA). DClosingAMount below collects the credit closing amounts
                    ' (DSPCLCRAMTA).
                    Dim nodes4 As XmlNodeList = node1.SelectNodes("DSPACCINFO/DSPCLDRAMT/DSPCLDRAMTA")

                    For Each node As XmlNode In nodes4

                        Try

                            DVal2 = node.InnerText

                            If DVal2 = "" Then

                                DOpeningBalanceAMount.Add("")

                            Else

                                DOpeningBalanceAMount.Add(DVal2)

                            End If

                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodes5 As XmlNodeList = node1.SelectNodes("DSPACCINFO/DSPCLCRAMT/DSPCLCRAMTA")

                    For Each node As XmlNode In nodes5

                        Try

                            DVal5 = node.InnerText

                            If DVal5 = "" Then

                                DClosingAMount.Add("")

                            Else

                                DClosingAMount.Add(DVal5)

                            End If

                        Catch ex As Exception

                        End Try

                    Next

                    Dim i As Integer = 0

                    ' The row count comes from the name nodes. A list shorter than that throws on
                    ' indexing, which the per-cell Try leaves as an empty cell.
                    While i <= (nodes.Count - 1)

                        Dgv_TrailBalance.Rows.Add()

                        Try

                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(0).Value = T_BalanceAmt(i)

                        Catch ex As Exception

                        End Try

                        Try

                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(1).Value = DPrimaryGroup(i)

                        Catch ex As Exception

                        End Try

                        Try

                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(2).Value = DPGroup(i)

                        Catch ex As Exception

                        End Try

                        Try

                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(3).Value = DOpeningBalanceAMount(i)

                        Catch ex As Exception

                        End Try

                        Try

                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(4).Value = DClosingAMount(i)

                        Catch ex As Exception

                        End Try

                        Try

                            ' Column 5 holds one amount per ledger: the debit closing amount when
                            ' there is one, otherwise the credit amount. An empty debit entry is
                            ' treated as Nothing, so a ledger with only a credit balance shows
                            ' that credit here.
                            If DOpeningBalanceAMount(i) = Nothing Then

                                Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = DClosingAMount(i)

                            Else

                                Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = DOpeningBalanceAMount(i)

                            End If

                        Catch ex As Exception

                        End Try

                        i = (i + 1)

                    End While

                Next

            Catch ex As Exception

                EndProgressBar()

                Dim result1 As Integer = MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Globals.ThisAddIn.Application.DisplayAlerts = True

                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub

            End Try

            Try

                Dim j As Integer = 1

                ' Starting at index 1 leaves the name column left-aligned and right-aligns every
                ' other column.
                While j <= (Dgv_TrailBalance.Columns.Count - 1)

                    Dgv_TrailBalance.Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    j = j + 1

                End While

            Catch ex As Exception

            End Try

            GFName = "Schedule3Report_CY"

            ' No rows means the reply had no DSPACCNAME/DSPDISPNAME nodes. The run stops before
            ' any sheet is added.
            If Dgv_TrailBalance.RowCount = 0 Then

                EndProgressBar()

                Dim result1 As Integer = MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Globals.ThisAddIn.Application.ScreenUpdating = True

                Globals.ThisAddIn.Application.DisplayAlerts = True

                Exit Sub

            End If

            ' The new sheet is inserted after the active one and becomes active, and every
            ' ActiveSheet reference below works on it until TB_CY is selected.
            Dim WsSht As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim NewMasterSheetName As String

            Dim GFname1 As String = GFName

            Try

                NewMasterSheetName = ListOfSheetNames(GFname1)

                Globals.ThisAddIn.Application.ActiveSheet.Name = NewMasterSheetName

                ' The sheet name is kept so that the temporary sheet can be deleted after the
                ' pivots are refreshed, on both the success and the error path.
                DeleteShtName1 = NewMasterSheetName

            Catch ex As Exception

            End Try

            Try

                Delimiters()

            Catch ex As Exception

            End Try

            'add the header first into Excel
            For Col = 0 To Dgv_TrailBalance.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = Dgv_TrailBalance.Columns(Col).HeaderText.ToString
            Next
            'header added into excel

            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet

            Dim misValue As Object = System.Reflection.Missing.Value

            With ws

                .Range("A1", misValue).EntireRow.Font.Bold = True

                Dgv_TrailBalance.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                Dgv_TrailBalance.SelectAll()

                ' All grid cells are copied as tab-separated Unicode text without headers. Header
                ' text was already written to row 1 one cell at a time.
                Dim ClipText As String = TryCast(Dgv_TrailBalance.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                Clipboard.SetText(ClipText, TextDataFormat.UnicodeText)

                ' The paste range starts at row 2 under the headers and ends at row RowCount + 1.
                ' With 120 grid rows and 6 columns, it ends at row 121 in the column that
                ' ConvertToLetter gives for 6.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_TrailBalance.ColumnCount) & "" & Dgv_TrailBalance.RowCount + 1, misValue).Select()

                .Paste()

                Clipboard.Clear()

            End With

            releaseObject1(ws)

            ' Columns D to F hold the debit, credit and combined amounts, which are grid columns 3
            ' to 5.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:F").Select()

            Globals.ThisAddIn.Application.Selection.NumberFormat = "_($* #,##0.00_);_($* (#,##0.00);_($* ""-""??_);_(@_)"

            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            '============================================================================================================================

            'Dgv_TrailBalance

            'PivoT TAble Updations

            'Dgv_TrailBalance
            Try

                ' The used range starts at row 1 with the headers, so its row count is also the
                ' last data row's index. With 120 data rows, "A2:F121" is copied.
                Dim ColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & ColCount & "").Select()

                Globals.ThisAddIn.Application.Selection.Copy()

                ' The six pasted columns land in C to H of TB_CY, starting at row 3 under the
                ' template's own headers.
                Globals.ThisAddIn.Application.Sheets("TB_CY").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Paste()

                Globals.ThisAddIn.Application.CutCopyMode = False

                With Globals.ThisAddIn.Application.Selection.Font

                    .Name = "Calibri"

                    .Size = 11

                    .Strikethrough = False

                    .Superscript = False

                    .Subscript = False

                    .OutlineFont = False

                    .Shadow = False

                    .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone

                    .ThemeColor = Excel.XlThemeColor.xlThemeColorLight1

                    .TintAndShade = 0

                    .ThemeFont = Excel.XlThemeFont.xlThemeFontMinor

                End With

                ' lastrow is measured on TB_CY after the paste, so the fills below reach the last
                ' pasted ledger.
                Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()

                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A3:A" & lastrow & ""))

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("I3").Select()

                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("I3:I" & lastrow & ""))

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("K3:P3").Select()

                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("K3:P" & lastrow & ""))

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Select()

            Catch ex As Exception

                ' Rethrowing sends a TB_CY failure to the outer handler, which restores Excel,
                ' shows the message and skips the pivot refresh and the payables step.
                Throw

            End Try

            Try


                Globals.ThisAddIn.Application.Sheets("TBPivot").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Select()

                ' Only Format 1 and Format 2 refresh pivots. Format 3 left earlier, and any other
                ' selection refreshes nothing.
                If Cbo_SelectTemplates.SelectedItem.ToString = "Format 1" Then


                    Globals.ThisAddIn.Application.ActiveSheet.PivotTables("PivotTable1").PivotCache.Refresh()

                ElseIf Cbo_SelectTemplates.SelectedItem.ToString = "Format 2" Then

                    Globals.ThisAddIn.Application.ActiveSheet.PivotTables("PivotTable1").PivotCache.Refresh()


                End If


                'Dgv_TrailBalance

                'PivoT TAble Updations

                Globals.ThisAddIn.Application.Sheets("Tally TB Pivot").Select()

                ' On this sheet the pivot to refresh depends on the format: PivotTable5 for Format
                ' 1, PivotTable1 for Format 2.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B4").Select()


                If Cbo_SelectTemplates.SelectedItem.ToString = "Format 1" Then


                    Globals.ThisAddIn.Application.ActiveSheet.PivotTables("PivotTable5").PivotCache.Refresh()

                ElseIf Cbo_SelectTemplates.SelectedItem.ToString = "Format 2" Then

                    Globals.ThisAddIn.Application.ActiveSheet.PivotTables("PivotTable1").PivotCache.Refresh()


                End If

                ' Alerts are turned off again just before Delete so that Excel does not ask for
                ' confirmation, whatever state earlier steps left them in.
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Sheets(DeleteShtName1).Delete()

                Globals.ThisAddIn.Application.Sheets("BS").Select()


            Catch ex As Exception

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' The error path still removes the temporary sheet and moves to BS. An error
                ' raised here, such as a missing BS sheet, goes to the outer handler.
                Globals.ThisAddIn.Application.Sheets(DeleteShtName1).Delete()

                Globals.ThisAddIn.Application.Sheets("BS").Select()


            End Try

            EndProgressBar()

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


        Catch ex As Exception

            ' Every failure caught here restores alerts and screen updating before it reports the
            ' message and exits.
            EndProgressBar()

            Globals.ThisAddIn.Application.DisplayAlerts = True

            Globals.ThisAddIn.Application.ScreenUpdating = True

            Dim result1 As Integer = MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            EndProgressBar()

            Exit Sub

        End Try

        ' The exits above skip this, and its own errors are ignored.
        Try

            'TB Trial Balance Fields Actulas 
            Read_BillPayables_CY()

        Catch ex As Exception

        End Try

        ' The success message appears whenever the payables step is reached, even if some of the
        ' swallowed steps above failed.
        Dim result As Integer = MessageBox.Show("Current Year Schedule-III Reports Generated Successfully.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Me.Close()

        Globals.ThisAddIn.Application.DisplayAlerts = True

        Globals.ThisAddIn.Application.ScreenUpdating = True
        ''=======================================================================================================================================================3

    End Sub

End Class
