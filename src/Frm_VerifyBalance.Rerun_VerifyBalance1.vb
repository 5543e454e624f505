' Fetches a balances report as an XML string, loads it into the Dgv_Display grid, then copies that
' grid onto a new formatted worksheet in the active Excel workbook. Rerun_VerifyBalance1 works in
' three stages. First it requests and cleans the response text. Next it walks the ENVELOPE
' element, pairing each TNETSAACCNAME with the TNETSABAL at the same position. Last it builds the
' sheet through the clipboard. Shared state links the stages: RequestXML is set before the
' request, GFName names the new sheet, and pfFolderPath locates the test_Db.XML fallback file that
' is deleted at the end.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.IO
Partial Public Class Frm_VerifyBalance
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Early exits show a message or stop silently and leave the form open. Me.Close is reached
    ''' only once the sheet has been built, or after it was removed because A1 was empty.
    ''' </summary>
    Public Sub Rerun_VerifyBalance1()
        ' Screen updating is switched off for the whole run. Every exit path below turns it back
        ' on and ends the progress bar, so Excel is not left frozen.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim OpBal As String
        Dim Debit As String
        Dim Credit As String
        Dim ClBal As String
        Try
            STartProgressBar()
            Dim LastYear As String = Nothing
            Dim gProcName As String = "Verification_of_Balances"
            LastYear = VerifyBalStartYear + 1
            Dim Report As String = Nothing
            RequestXML = Nothing

            Try
                ' RequestXML is loaded from gReSecFld immediately before Response_TallyRequest is
                ' called, and the result becomes the report text.
                RequestXML = gReSecFld

                Report = Nothing
                ' An exception from the request falls to the catch below. That catch reports a
                ' connection error and aborts before any parsing.
                Report = Response_TallyRequest()
                Try
                    ' If Report is Nothing, this Replace throws and the error is swallowed. The
                    ' Nothing check further down then ends the run.
                    Report = Report.Replace("?", "")

                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic a string equals Nothing when it is Nothing or empty. So both an
            ' absent and an empty response end the run quietly, with no message.
            If Report = Nothing Then

                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Try

                Dim line As String = Report

                ' Removes encoded line breaks and &quot; entities from the response before it is
                ' parsed as XML.
                Dim regexp2 As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                Dim r2 As String = regexp2.Replace(line, "")

                Report = r2
            Catch ex As Exception
            End Try


            Try

                Dim xDoc As New Xml.XmlDocument
                Try
                    ' Parsing straight from the string is tried first. If it fails, GetNewXMLFile
                    ' is given the report and test_Db.XML under pfFolderPath is loaded instead.
                    xDoc.Load(New System.IO.StringReader(Report))

                Catch ex As Exception
                    GetNewXMLFile(Report)
                    xDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' "/ENVELOPE" is an absolute path, so it matches only the document element and
                ' only when that element is named ENVELOPE. The outer loop therefore runs at most
                ' once.
                Dim xNodelist As Xml.XmlNodeList = xDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim AccountingGroup As String = ""
                Dim MainGroupName As String = ""

                For Each xnode_MainHead As Xml.XmlNode In xNodelist
                    ' NewCounter is the position of the current TNETSAACCNAME within the envelope.
                    ' It selects which TNETSABAL sibling supplies that account's figures.
                    Dim NewCounter As Integer = 0

                    Dim gNameList_SubGrps As Xml.XmlNodeList = xnode_MainHead.SelectNodes("TNETSAACCNAME")

                    For Each xnode_SubGrops As Xml.XmlNode In gNameList_SubGrps
                        MainGroupName = ""
                        Try
                            ' If TNETSADISPNAME is missing, MainGroupName stays empty and the row
                            ' is still written with a blank first cell.
                            MainGroupName = xnode_SubGrops.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            AccountingGroup = xnode_MainHead.SelectSingleNode("SIMPLEFIELD").InnerText
                        Catch ex As Exception

                        End Try

                        Dim TNETSABALCounter As Integer = 0
                        Try

                            Dim gNameList_PartyNames As Xml.XmlNodeList = xnode_MainHead.SelectNodes("TNETSABAL")

                            For Each xnode As Xml.XmlNode In gNameList_PartyNames

                                ' Only the balance at the same position as the name is used. For
                                ' example, names A and B with balances b0 and b1 give rows A/b0
                                ' and B/b1. If a third name has no third balance, no row is added
                                ' for it.
                                If NewCounter = TNETSABALCounter Then
                                    ' These are reset so a missing element cannot carry the
                                    ' previous account's value forward. A missing element leaves
                                    ' its variable empty and its cell blank; the other figures
                                    ' are still written.
                                    OpBal = ""
                                    Debit = ""
                                    Credit = ""
                                    ClBal = ""
                                    Try
                                        OpBal = xnode.SelectSingleNode("TNETSAOPBAL").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        Debit = xnode.SelectSingleNode("TNETSANETT/TNETSADEBIT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        Credit = xnode.SelectSingleNode("TNETSANETT/TNETSACREDIT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ClBal = xnode.SelectSingleNode("TNETSACLBAL").InnerText
                                    Catch ex As Exception

                                    End Try


                                    ' GFName is set with each row written. It later chooses the
                                    ' new sheet's name through ListOfSheetNames and names the
                                    ' sheet that is deleted if A1 is empty.
                                    GFName = "SummaryOfBalances_Custom"

                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = MainGroupName
                                    ' The sign picks the column. An opening balance of "-500" goes
                                    ' into cell 1 as "500", while "300" goes into cell 2. An empty
                                    ' value has no minus and lands in cell 2 as blank.
                                    If OpBal.Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OpBal.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = OpBal

                                    End If

                                    ' Debit always goes to cell 3 with any minus removed, and
                                    ' credit goes to cell 4 unchanged.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = Debit.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = Credit
                                    ' The closing balance is split the same way: negatives without
                                    ' the sign in cell 5, everything else in cell 6.
                                    If ClBal.Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClBal.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ClBal

                                    End If

                                End If
                                TNETSABALCounter = TNETSABALCounter + 1
                            Next
                        Catch ex As Exception

                        End Try
                        NewCounter = NewCounter + 1
                    Next

                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Verification of Balances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' A zero row count means no name and balance pair was written, so no sheet is created.
            If Dgv_Display.RowCount = 0 Then

                EndProgressBar()
                MessageBox.Show("Verification of Balances: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End If

            Dim xlsheet As Object
            ' Worksheets.Add places the new sheet after the current one and makes it active. All
            ' later ActiveSheet calls therefore target it.
            xlsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim xlWSName As String = GFName

            Try
                ' If ListOfSheetNames fails, the error is ignored and the sheet keeps the name
                ' Excel gave it.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(xlWSName)

            Catch ex As Exception

            End Try

            Try
                Delimiters()


            Catch ex As Exception
            End Try

            For xlcol As Integer = 0 To Dgv_Display.Columns.Count - 1
                ' Grid header texts fill row 1, one column per grid column, starting at column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, xlcol + 1) = Dgv_Display.Columns(xlcol).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ''''''''''''''''Select all cells'''''''''''''''''''''''
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' Copying without header text yields only the data rows as tab-separated Unicode
                ' text. Pasting that text lets Excel split it into cells.
                Dgv_Display.SelectAll()
                Dim s As String = TryCast(Dgv_Display.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                ' The paste range starts at A2, below the headers. Its last row is RowCount + 1,
                ' so 10 grid rows end at row 11.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()

                .Paste()
                ' The clipboard is cleared so the copied grid text does not stay behind after the
                ' paste.
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)


            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Freezing panes with row 2 selected keeps the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            ''>>>>>>>>>>>>>>>>>>>>>> Width set after Changeing VerticalAlignment >>>>>>>>>>>>>>>>>>

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            'Coulumn Width Code
            For iCol As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
                ' long names grow taller rather than wider.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.WrapText = True

                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).select()
            Next

            Try


                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                ' Columns B to G hold the six balance figures and get the Comma number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception
            End Try


            ''''''''''''''''Select single cell to avoid large Excel File'''''''''''''''''
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' An empty A1 means no header was written. The sheet named GFName is then deleted
                ' and the user is told no records were found.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()

                    EndProgressBar()
                    MessageBox.Show("Verification of Balances: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception

            End Try


            Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' The figure columns B to G are right-aligned, while column A, holding the names,
                ' stays left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' Row 1 is re-centred after the column alignments above, which also covered the
                ' header cells.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Try
                ' The fallback XML file is removed whether or not it was used, so a later run
                ' cannot read a stale copy.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Me.Close()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Verification of Balances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()

        End Try
    End Sub

End Class
