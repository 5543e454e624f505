' Builds the previous-year trial balance for the Schedule III workbook. The button handler sends
' an XML export request through GlobalVariable1 and patches the response text so that every
' account block carries PRIMARYGROUP and PARENT elements. It then reads the accounts into five
' parallel lists and fills Dgv_TrailBalance from them. The grid is written to a new worksheet
' through the clipboard, copied into TB_PY at C3, and the formulas in TB_PY are filled down to
' match. Finally it refreshes the pivot tables, deletes the temporary sheet, runs
' Read_BillPayables_PY and closes the form.
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Workbook = Microsoft.Office.Interop.Excel.Workbook
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports WINCER_M
Imports WINCOM
Imports WINCER_GRD
Imports WINCER_Tab.CustomTabControl
Imports System.IO.Path
Imports Excel_Application = Microsoft.Office.Interop.Excel.Application
Imports System.Web.Script.Serialization
Imports System.Net.WebRequestMethods
Imports WINCER_Data
Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

    Private Sub Btn_PreviousFinancialYear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_PreviousFinancialYear.Click
        ' Kept off for the whole run and restored after the form closes, or at an early exit.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Any failure here is ignored, so the request below is built from whatever
            ' FinancialPreviousStartDate and FinancialPreviousEndDate hold at this point.
            Call Load_CompanyDetailsAndMasterData()
        Catch ex As Exception

        End Try
        Try

            Call STartProgressBar()
            ' New rows are always written at RowCount - 1, so the grid must start empty or earlier
            ' results would mix with this run's rows.
            Dgv_TrailBalance.Rows.Clear()
            Dim ResponseXML As String = Nothing
            RequestXML = Nothing
            Try
                ' Asks for the Trial Balance report as XML, ledger-wise, with closing balances
                ' only. For ledger lines, the TDL adds two fields at the start of each line,
                ' tagged PARENT and PRIMARYGROUP. The report's from and to dates are the previous
                ' financial year dates. Response_TallyRequest takes no arguments, so RequestXML is
                ' set before it is called.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>No</DSPShowOpening><DSPShowClosing>Yes</DSPShowClosing><DSPShowTrans>No</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>No</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineF:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineF"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypEField</ADD></LINE><FIELD NAME=""TypEField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$Parent:Ledger:#DSPDispName</SET><XMLTAG>Parent</XMLTAG></FIELD><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineG:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineG"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypFField</ADD></LINE><FIELD NAME=""TypFField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$_PrimaryGroup:Ledger:#DSPDispName</SET><XMLTAG>PrimaryGroup</XMLTAG></FIELD><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: IsLedgerWise :""Yes""</ADD><ADD>SET: SVFROMDATE:" & FinancialPreviousStartDate & "</ADD><ADD>SET: SVTODATE:" & FinancialPreviousEndDate & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ResponseXML = Nothing
                ResponseXML = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every "?" in the response, including any inside names. On a Nothing
                    ' response the call throws, the error is swallowed, and the Nothing is caught
                    ' by the check further down.
                    ResponseXML = ResponseXML.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Only a failure building or sending the request reaches here; Excel settings are
                ' restored before returning because the normal restore at the end is skipped.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            Try
                Dim Responsexmlstring As String = Nothing
                Responsexmlstring = ResponseXML
                ' CR LF pairs are removed only in this copy, which is used just for the Contains
                ' test; "<ENVELOPE>" + vbCrLf + " <DSPACCNAME>" becomes "<ENVELOPE> <DSPACCNAME>",
                ' which matches.
                Responsexmlstring = Regex.Replace(Responsexmlstring, vbCrLf, "")
                Dim pattern_checkprimaryamt As String = "<ENVELOPE> <DSPACCNAME>"
                ' If the first account block has no group fields, an empty PRIMARYGROUP and PARENT
                ' are inserted after the root tag. This keeps the positional lists aligned with
                ' the names. The insertion is applied to ResponseXML itself, so its line breaks
                ' are kept.
                If Responsexmlstring.Contains(pattern_checkprimaryamt) Then
                    Try
                        Dim input = ResponseXML
                        Dim inRgx03 = New Regex("<ENVELOPE>", RegexOptions.Compiled)
                        Dim result2 = inRgx03.Replace(input, "<ENVELOPE><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT>")
                        ResponseXML = result2
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            Try
                Dim Responsexmlstring As String = Nothing
                Responsexmlstring = ResponseXML
                Responsexmlstring = Regex.Replace(Responsexmlstring, vbCrLf, "")
                ' Pads any account that directly follows another account's DSPACCINFO with empty
                ' group elements. For example, "</DSPACCINFO> <DSPACCNAME>" becomes
                ' "</DSPACCINFO><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT><DSPACCNAME>".
                If Responsexmlstring.Contains("</DSPACCINFO> <DSPACCNAME>") Then
                    Try
                        Dim input3 = Responsexmlstring
                        Dim inRgx03 = New Regex("</DSPACCINFO> <DSPACCNAME>", RegexOptions.Compiled)
                        Dim result3 As String = inRgx03.Replace(input3, "</DSPACCINFO><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT><DSPACCNAME>")
                        ' result3 comes from the flattened copy, so when this branch runs
                        ' ResponseXML loses its CR LF pairs from here on.
                        ResponseXML = result3
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception

            End Try
            ' In VB, a String compared with Nothing using = is also True for "", so an empty
            ' response ends the run here as well.
            If ResponseXML = Nothing Then
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                Dim input2 = ResponseXML
                ' Drops encoded line breaks and &quot; entirely, so quotes vanish from ledger
                ' names.
                Dim inRgx02 = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result2 = inRgx02.Replace(input2, "")
                ResponseXML = result2
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, and it would
                ' make Doc.Load fail.
                ResponseXML = ResponseXML.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim Doc As New XmlDocument()
                ' With no resolver, any DTD or external entity in the response is not fetched.
                Doc.XmlResolver = Nothing
                Try
                    Doc.Load(New StringReader(ResponseXML))
                Catch ex As Exception
                    ' On a parse failure the response is handed to GetNewXMLFile, and the document
                    ' is then read from test_Db.XML under pfFolderPath. If that load also fails,
                    ' the outer Catch below shows the message and returns.
                    Call GetNewXMLFile(ResponseXML)
                    Doc.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim arrAccname As ArrayList = New ArrayList
                Dim accounname As String = Nothing
                Dim arrParent As ArrayList = New ArrayList
                Dim parent As String = Nothing
                Dim arrPrimarygroup As ArrayList = New ArrayList
                Dim primarygroup As String = Nothing
                Dim arrmltamount As ArrayList = New ArrayList
                Dim mltamount As String = Nothing
                Dim arrmlsamount As ArrayList = New ArrayList
                Dim mlsamount As String = Nothing
                ' The absolute path matches only a root element named ENVELOPE, so the loop runs
                ' at most once. With any other root, no rows are added and the RowCount check
                ' further down reports no records.
                Dim nodelist As XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node As XmlNode In nodelist
                    ' All five lists are filled in document order and are matched only by
                    ' position. Row i pairs the i-th name with the i-th PARENT, PRIMARYGROUP and
                    ' amount nodes, which is why the padding above matters.
                    Dim Nodeacname As XmlNodeList = node.SelectNodes("DSPACCNAME/DSPDISPNAME")
                    For Each acnode As XmlNode In Nodeacname
                        Try
                            accounname = acnode.InnerText()
                            If accounname = "" Then
                                arrAccname.Add("")
                            Else
                                arrAccname.Add(accounname)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NodeParent As XmlNodeList = node.SelectNodes("PARENT")
                    For Each parentnode As XmlNode In NodeParent
                        Try
                            parent = parentnode.InnerText()
                            If parent = "" Then
                                arrParent.Add("")
                            Else
                                arrParent.Add(parent)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NodePrimarygroup As XmlNodeList = node.SelectNodes("PRIMARYGROUP")
                    For Each primarygroupnode As XmlNode In NodePrimarygroup
                        Try
                            primarygroup = primarygroupnode.InnerText()
                            If primarygroup = "" Then
                                arrPrimarygroup.Add("")
                            Else
                                arrPrimarygroup.Add(primarygroup)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ' Only the amounts under DSPCLDRAMT are collected here; they fill grid column
                    ' 3.
                    Dim Nodemltamount As XmlNodeList = node.SelectNodes("DSPACCINFO/DSPCLDRAMT/DSPCLDRAMTA")
                    For Each mltamountnode As XmlNode In Nodemltamount
                        Try
                            mltamount = mltamountnode.InnerText()
                            If mltamount = "" Then
                                arrmltamount.Add("")
                            Else
                                arrmltamount.Add(mltamount)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    ' The amounts under DSPCLCRAMT fill grid column 4.
                    Dim Nodemlsamount As XmlNodeList = node.SelectNodes("DSPACCINFO/DSPCLCRAMT/DSPCLCRAMTA")
                    For Each mlsamountnode As XmlNode In Nodemlsamount
                        Try
                            mlsamount = mlsamountnode.InnerText()
                            If mlsamount = "" Then
                                arrmlsamount.Add("")
                            Else
                                arrmlsamount.Add(mlsamount)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    ' The row count follows the number of names. If another list is shorter, its
                    ' index throws and is swallowed, leaving that cell blank. For example, 3 names
                    ' and 2 parents leave the third row's column 1 empty.
                    For mltsrowvalue As Integer = 0 To Nodeacname.Count - 1
                        Dgv_TrailBalance.Rows.Add()
                        Try
                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(0).Value = arrAccname(mltsrowvalue)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(1).Value = arrParent(mltsrowvalue)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(2).Value = arrPrimarygroup(mltsrowvalue)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(3).Value = arrmltamount(mltsrowvalue)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(4).Value = arrmlsamount(mltsrowvalue)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Column 5 takes the column-3 amount unless it is Nothing or "", and
                            ' then the column-4 amount. For example, "" and "1500.00" gives
                            ' "1500.00", while "2000.00" and "" gives "2000.00".
                            If arrmltamount(mltsrowvalue) = Nothing Then
                                Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = arrmlsamount(mltsrowvalue)
                            Else
                                Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = arrmltamount(mltsrowvalue)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Return
            End Try
            Try
                ' Starting at 1 leaves column 0, the account names, with default alignment.
                For index As Integer = 1 To Dgv_TrailBalance.Columns.Count - 1
                    Dgv_TrailBalance.Columns(index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
            Catch ex As Exception
            End Try
            ' GFName is the key used for the ListOfSheetNames lookup below.
            GlobalVariable1.GFName = "Schedule3Report_PY"
            If Dgv_TrailBalance.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Dim xlWorkSheet3 As Object
            ' The new sheet is added after the current active sheet and becomes the active sheet.
            ' Every ActiveSheet reference up to the copy into TB_PY relies on that.
            xlWorkSheet3 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim shtname As String = GlobalVariable1.GFName
            Dim j As Integer
            Dim xlSheet As Object
            Dim misValue As Object
            Try
                Dim sheetname4 As String
                ' DeleteShtName4 records the temporary sheet's name for the deletion after the
                ' pivot refresh. If the lookup fails, the sheet keeps its default name and
                ' DeleteShtName4 keeps whatever it held before.
                sheetname4 = GlobalVariable1.ListOfSheetNames(shtname)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname4
                DeleteShtName4 = sheetname4
            Catch ex As Exception
            End Try
            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' Grid column j goes to sheet column j + 1 in row 1, so the data paste below starts at
            ' row 2.
            For j = 0 To Dgv_TrailBalance.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = Dgv_TrailBalance.Columns(j).HeaderText.ToString
            Next
            xlSheet = Globals.ThisAddIn.Application.ActiveSheet
            misValue = Missing.Value
            Dim t As String
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid is copied as tab-separated Unicode text without headers and pasted at
                ' A2. With 6 columns and 40 rows, the target is A2 to the ConvertToLetter(6)
                ' column on row 41. The user's clipboard content is replaced and then cleared.
                Dgv_TrailBalance.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_TrailBalance.SelectAll()
                t = TryCast(Dgv_TrailBalance.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(t, TextDataFormat.UnicodeText)
                .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_TrailBalance.ColumnCount) & Dgv_TrailBalance.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)
            Call Globals.ThisAddIn.Application.ActiveSheet.Columns("D:F").Select()
            ' D:F are the three amount columns, grid columns 3 to 5.
            Globals.ThisAddIn.Application.Selection.NumberFormat = "_($* #,##0.00_);_($* (#,##0.00);_($* ""-""??_);_(@_)"
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Call Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
            Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Row 1 holds the headers, so the used-range row count serves as the last data row
                ' number.
                Dim xlastrowno As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & xlastrowno & "").Select()
                Call Globals.ThisAddIn.Application.Selection.Copy
                ' Pasting at C3 puts names in C, parents in D, primary groups in E and the three
                ' amounts in F:H of TB_PY.
                Call Globals.ThisAddIn.Application.Sheets("TB_PY").Select
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Select()
                Call Globals.ThisAddIn.Application.ActiveSheet.Paste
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
                ' Taken from TB_PY after the paste, so the fills below reach the last pasted row.
                Dim lastrowexcel As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
                    ' A3, I3 and K3:P3 hold the template's first-row content, and AutoFill copies
                    ' it down beside every pasted row. Each fill is allowed to fail on its own
                    ' without stopping the others.
                    Call Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A3:A" & lastrowexcel & ""))
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception
                End Try
                Try
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("I3").Select
                    Call Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("I3:I" & lastrowexcel & ""))
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception
                End Try
                Try
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("K3:P3").Select
                    Call Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("K3:P" & lastrowexcel & ""))
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception
                End Try
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Select()
            Catch ex As Exception
                ' The rethrow goes to the outermost Catch, which returns before the temporary
                ' sheet is deleted.
                Throw
            End Try
            Try
                Call Globals.ThisAddIn.Application.Sheets("TBPivot").Select()
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Select()
                ' Both templates refresh PivotTable1 on TBPivot, and any other selection skips the
                ' refresh. If nothing is selected, ToString throws and the Catch below still
                ' deletes the temporary sheet.
                If Cbo_SelectTemplates.SelectedItem.ToString() = "Format 1" Then
                    Call Globals.ThisAddIn.Application.ActiveSheet.PivotTables("PivotTable1").PivotCache.Refresh
                ElseIf Cbo_SelectTemplates.SelectedItem.ToString() = "Format 2" Then
                    Call Globals.ThisAddIn.Application.ActiveSheet.PivotTables("PivotTable1").PivotCache.Refresh
                End If
                Call Globals.ThisAddIn.Application.Sheets("Tally TB Pivot").Select()
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("B4").Select()
                If Cbo_SelectTemplates.SelectedItem.ToString() = "Format 1" Then
                    ' On Tally TB Pivot the pivot name depends on the template: PivotTable5 for
                    ' Format 1 and PivotTable1 for Format 2.
                    Call Globals.ThisAddIn.Application.ActiveSheet.PivotTables("PivotTable5").PivotCache.Refresh
                ElseIf Cbo_SelectTemplates.SelectedItem.ToString() = "Format 2" Then
                    Call Globals.ThisAddIn.Application.ActiveSheet.PivotTables("PivotTable1").PivotCache.Refresh
                End If
                ' Alerts are switched off again so Excel's delete confirmation does not appear.
                ' The same deletion runs in the Catch so a failed refresh still removes the
                ' temporary sheet. If the deletion itself fails there, the outer Catch handles it.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(DeleteShtName4).Delete
                Globals.ThisAddIn.Application.Sheets("BS").Select()
            Catch ex As Exception
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(DeleteShtName4).Delete
                Globals.ThisAddIn.Application.Sheets("BS").Select()
            End Try
            Call EndProgressBar()
            Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Excel settings are restored here because this path returns before the restore at the
            ' end of the handler.
            Call EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call EndProgressBar()
            Return
        End Try

        ' The Return and Exit Sub paths above skip this and the success message. The outer Catch
        ' returns as well, so neither runs after it.
        Try
            ' Errors from Read_BillPayables_PY are ignored, so the success message still appears
            ' even if it fails.
            Call Read_BillPayables_PY()
        Catch ex As Exception
        End Try

        MessageBox.Show("Previous Year Schedule-III Reports Generated Successfully.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
