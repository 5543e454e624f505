' Runs the account balance check: after validating the chosen period, it sends a fixed XML export
' request, cleans the reply, parses it into ledger rows in Dgv_Display and writes those rows to a
' new Excel worksheet. Parsing pairs each TNETSAACCNAME element with the TNETSABAL element at the
' same position under the ENVELOPE root. The grid reaches the sheet through the clipboard, then
' the sheet is formatted and, for the summary option, the group column is dropped. Shared fields
' RequestXML and GFName carry the request and the sheet base name, and pfFolderPath locates a
' fallback XML file that is deleted at the end.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Partial Public Class Frm_VerifyBalance
    Inherits System.Windows.Forms.Form

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Screen updating and alerts stay off for the whole run; the invalid-date branch and the
        ' outer Catch turn them back on before leaving.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Only the calendar dates are compared, so a start later than the end on the same day
            ' passes.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Call STartProgressBar()
            Dim response As String = Nothing
            RequestXML = Nothing

            Try
                ' The export request is built in full here; Response_TallyRequest takes no
                ' arguments, so RequestXML set on this line is the only request data prepared
                ' before the call.
                RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA AccountBalances</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></DESC></BODY></ENVELOPE>"
                response = Nothing 'call the function for request
                response = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws and the empty Catch swallows it,
                    ' leaving the Nothing for the check below.
                    response = response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' With VB string comparison Nothing equals "", so both a missing and an empty reply
            ' end the run here without a message.
            If response = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If


            Try
                Dim input As String = response
                ' Encoded CR/LF entities and &quot; are removed before parsing, so values hold no
                ' line breaks or quote marks.
                Dim regex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim output As String = regex.Replace(input, "")
                response = output
            Catch ex As Exception

            End Try
            Try
                Dim xmlDoc As New XmlDocument()
                Try

                    ' When the reply will not parse as XML, GetNewXMLFile receives it and the
                    ' document is loaded from test_Db.XML in the PRISAREX\T_CAAT folder instead;
                    ' that file is removed near the end.
                    xmlDoc.Load(New System.IO.StringReader(response))

                Catch ex As Exception
                    Call GetNewXMLFile(response)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try
                '*************************************************************************************************************************************
                Dim xmlnode_parent As XmlNodeList

                ' An absolute path to the root means this loop runs at most once, for the ENVELOPE
                ' element itself.
                xmlnode_parent = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim GroupName As String = ""
                Dim LedgerName As String = ""
                For Each nodePARENT As XmlNode In xmlnode_parent
                    ' LoopIndex counts ledger names so each one can be matched to the balance node
                    ' at the same position.
                    Dim LoopIndex As Integer = 0
                    Dim xmlNodeListTNETSAACCNAME As XmlNodeList = nodePARENT.SelectNodes("TNETSAACCNAME")
                    For Each xmlNodeChildTNETSAACCNAME As XmlNode In xmlNodeListTNETSAACCNAME 'Group
                        ' Reset per ledger so a name missing its TNETSADISPNAME child shows as an
                        ' empty cell rather than the previous ledger's name.
                        LedgerName = ""
                        Try
                            LedgerName = xmlNodeChildTNETSAACCNAME.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' This reads the first SIMPLEFIELD under the root, so every ledger
                            ' gets the same group; if it is missing, GroupName keeps its last
                            ' value, "" at first.
                            GroupName = nodePARENT.SelectSingleNode("SIMPLEFIELD").InnerText
                        Catch ex As Exception

                        End Try

                        Dim loopCount As Integer = 0
                        Try
                            Dim xmlNodeListTNETSABAL As XmlNodeList = nodePARENT.SelectNodes("TNETSABAL")
                            For Each xmlNodeChildTNETSABAL As XmlNode In xmlNodeListTNETSABAL

                                ' Balance nodes before the matching position are skipped while
                                ' loopCount catches up; for LoopIndex 2, nodes 0 and 1 are skipped
                                ' (loopCount becomes 1, then 2) and node 2 is read. After a row is
                                ' added, loopCount moves past LoopIndex, so later nodes are
                                ' skipped too and each ledger yields at most one row.
                                If LoopIndex <> loopCount Then
                                    loopCount = loopCount + 1
                                    Continue For
                                End If

                                Dim Opening As String = Nothing
                                Dim Debit As String = Nothing
                                Dim Credit As String = Nothing
                                Dim Closing As String = Nothing

                                ' A missing child makes SelectSingleNode return Nothing, InnerText
                                ' then throws, and the value stays Nothing, giving an empty cell.
                                Try
                                    Opening = xmlNodeChildTNETSABAL.SelectSingleNode("TNETSAOPBAL").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    Debit = xmlNodeChildTNETSABAL.SelectSingleNode("TNETSANETT/TNETSADEBIT").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    Credit = xmlNodeChildTNETSABAL.SelectSingleNode("TNETSANETT/TNETSACREDIT").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    Closing = xmlNodeChildTNETSABAL.SelectSingleNode("TNETSACLBAL").InnerText
                                Catch ex As Exception

                                End Try
                                '*************************************************************************************************************************************
                                If Rb_Details.Checked Then
                                    Continue For
                                ElseIf Rb_Summary.Checked Then
                                    ' GFName becomes the base name for the new worksheet below.
                                    GFName = "Tally_VerifyBalance_Summary"
                                    '*************************************************************************************************
                                    Try
                                        With Dgv_Display
                                            .Rows.Add()
                                            .Rows(.RowCount - 1).Cells(0).Value = LedgerName
                                            .Rows(.RowCount - 1).Cells(1).Value = GroupName
                                            .Rows(.RowCount - 1).Cells(2).Value = Opening
                                            ' Minus signs are stripped from the debit so it shows
                                            ' as a positive amount.
                                            .Rows(.RowCount - 1).Cells(3).Value = If(Debit Is Nothing, Nothing, Debit.Replace("-", ""))
                                            .Rows(.RowCount - 1).Cells(4).Value = Credit
                                            .Rows(.RowCount - 1).Cells(5).Value = Closing
                                        End With
                                    Catch ex As Exception

                                    End Try
                                Else
                                    Continue For
                                End If
                                loopCount = loopCount + 1
                            Next
                        Catch ex As Exception
                        End Try
                        LoopIndex = LoopIndex + 1
                    Next

                Next
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            ' Zero rows means nothing was parsed or no option added rows, and no sheet is created.
            If Dgv_Display.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            '*****************************************************************
            Dim ExcelRefName As Object

            ' Adding a worksheet makes it the active sheet, so every later ActiveSheet call
            ' targets this new sheet.
            ExcelRefName = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)) 'Adding a new worksheet

            Dim SheetBaseName As String = GFName

            Try
                Dim MDate1 As String = ListOfSheetNames(SheetBaseName) 'This function used to create a sheetname that is not already used
                ' If renaming fails, the empty Catch keeps Excel's default sheet name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = MDate1
            Catch

            End Try
            Dim iCols As Integer
            For iCols = 0 To Dgv_Display.Columns.Count - 1
                ' Row 1 gets the grid headers, which is why the pasted data starts on row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCols + 1) = Dgv_Display.Columns(iCols).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True 'Making first line to bold
                ' Headers are left out of the copy because row 1 already holds them.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()

                Dim Clpbd As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' This replaces whatever the user had on the clipboard, and the Clear below leaves
                ' it empty.
                Clipboard.SetText(Clpbd, TextDataFormat.UnicodeText)
                ' The paste range ends on RowCount + 1 because of the header row; 10 grid rows
                ' fill sheet rows 2 to 11.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select() 'Select paste points 
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            '*********************************************************************************************
            'Refer Module 1 "objApp.Sheets()" during coding object name get from Imm Window
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33 'Color Code for each tab


            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'Row and Column value to be known from Imm win (Cant understand )

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each column wider than 80 after autofit is capped at 80 and wrapped, so long ledger
            ' names stay readable.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

            Next
            If Rb_Summary.Checked Then
                Try
                    ' Column B holds the group name, identical on every row, so the summary drops
                    ' it; ledger names stay in A and the four amounts shift to B:E.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete()
                Catch ex As Exception

                End Try
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    ' Names are left aligned and the amounts in B:E right aligned, so figures line
                    ' up by their last digit.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

            ElseIf Rb_Details.Checked Then

            End If

            '****************************************************
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' This leaves the header row left aligned, replacing the centering set above.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            '****************************************************

            Call EndProgressBar()
            Try
                ' Only the fallback path writes this file; deleting it keeps a stale copy from
                ' being loaded on a later run.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' The form closes before screen updating and alerts are restored.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any failure not caught deeper lands here, restoring screen updating and alerts
            ' before showing the message.
            Call EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call EndProgressBar()
        End Try
    End Sub


End Class
