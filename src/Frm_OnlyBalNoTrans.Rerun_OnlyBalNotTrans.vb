' Fetches an account listing response, turns it into grid rows for accounts that show no debit or
' credit movement, and exports those rows to a new Excel sheet. Rerun_OnlyBalNotTrans parses each
' ENVELOPE, pairs the i-th DSPACCNAME with the i-th DSPACCINFO, and fills Dgv_Display with the
' opening, debit, credit and closing amounts. Rows that have movement, and the Profit & Loss A/c
' row, are blanked. The grid is then pasted into a worksheet through the clipboard, and column and
' row deletions reduce it to the account name and the closing amount split by sign into two
' columns. Screen updating is switched off at the start and restored at each exit, and the sheet
' is deleted again when no account row remains.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO
Imports System.Reflection.Emit
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Imports System.Drawing.Printing

Partial Public Class Frm_OnlyBalNoTrans
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_OnlyBalNotTrans()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Each rerun starts from an empty grid, because RowCount later decides whether any account
        ' qualified and leftover rows would distort that check.
        Me.Dgv_Display.Rows.Clear()
        Dim conn1 As String = Nothing
        RequestXML = Nothing
        Try
            STartProgressBar()
            ' RequestXML is filled from gReSecFld before Response_TallyRequest is called, and the
            ' returned text is kept in conn1 for parsing.
            RequestXML = gReSecFld

            conn1 = Nothing
            conn1 = Response_TallyRequest()
            Try
                ' All question marks are stripped before parsing. If the response is Nothing,
                ' Replace throws and the empty handler swallows it, so the Nothing check further
                ' down reports that no data came back.
                conn1 = conn1.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Only failures from starting the progress bar or from the request call arrive here,
            ' since the inner steps swallow their own exceptions.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try


        ' VB treats an empty string as equal to Nothing, so an empty response also ends the run.
        If conn1 = Nothing Or conn1 = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs with no transactions: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Dim xmlDoc As New XmlDocument

            xmlDoc.Load(New StringReader(conn1))
            Dim nodelist As XmlNodeList
            ' Each ENVELOPE holds parallel lists of DSPACCNAME and DSPACCINFO elements, and these
            ' are matched by position rather than by nesting.
            nodelist = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

            Dim Nm, ns, nf As String
            Nm = ""
            ns = ""
            nf = ""
            For Each st1 As XmlNode In nodelist
                Dim nl As XmlNodeList = st1.SelectNodes("DSPACCNAME")
                ' i counts names within the current envelope and restarts at zero for each
                ' envelope.
                Dim i As Integer = 0
                For Each xn As XmlNode In nl
                    Nm = ""
                    Try
                        ' A name without DSPDISPNAME leaves Nm as an empty string, and the loop
                        ' carries on.
                        Nm = xn.SelectSingleNode("DSPDISPNAME").InnerText
                    Catch ex As Exception
                    End Try

                    Dim j As Integer = 0
                    Try
                        Dim nl1 As XmlNodeList = st1.SelectNodes("DSPACCINFO")
                        For Each xn1 As XmlNode In nl1
                            ' Info elements are skipped until j reaches i, so name i is paired
                            ' with info i. With i = 2, infos 0 and 1 are skipped and info 2 fills
                            ' a row. Every later info is skipped too, because j has moved past i.
                            If i <> j Then
                                j = j + 1
                                Continue For
                            End If


                            Dim Vchs1 As String = Nothing
                            Dim ups1 As String = Nothing
                            Dim scs1 As String = Nothing
                            Dim uoms1 As String = Nothing


                            ' Each amount is read in its own handler, so a missing node leaves
                            ' only that value as Nothing. Opening goes to column 1, debit to 3,
                            ' credit to 4 and closing to 5.
                            Try
                                Vchs1 = xn1.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                            Catch ex As Exception
                            End Try

                            Try
                                scs1 = xn1.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                            Catch ex As Exception
                            End Try

                            Try
                                uoms1 = xn1.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                            Catch ex As Exception
                            End Try

                            Try
                                ups1 = xn1.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                            Catch ex As Exception
                            End Try

                            Dgv_Display.Rows.Add()
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = Nm
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Vchs1
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = scs1
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = uoms1
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ups1

                            ' Under late-bound comparison a Nothing cell equals an empty string. A
                            ' row is kept only when debit and credit are both absent or empty; any
                            ' movement blanks all seven cells.
                            If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "" Then
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                            End If

                            ' Closing balances are split by sign: -1500.00 stays in column 5 as
                            ' 1500.00, while 2000.00 moves to column 6 and column 5 is cleared.
                            ' This also runs on rows blanked above, but their opening cell stays
                            ' empty, and that is what removes them from the sheet later.
                            If ups1.Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ups1.Replace("-", "")
                            Else

                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ups1.Replace("-", "")
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                            End If
                            ' The Profit & Loss A/c row is blanked completely, including the
                            ' closing values just written, so it is dropped together with the
                            ' other blank rows.
                            If Nm = "Profit & Loss A/c" Then

                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                            End If
                            j = j + 1
                        Next
                    Catch ex As Exception
                    End Try
                    i = i + 1
                Next
            Next

            ' Starting at 1 leaves the name column at its default alignment and right-aligns the
            ' amount columns.
            For ko As Integer = 1 To Me.Dgv_Display.Columns.Count - 1
                Me.Dgv_Display.Columns(ko).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next

            ' GFName is the base name passed to ListOfSheetNames for the new sheet.
            GFName = "Acc_NoTrans"

            ' An empty grid means no info element was paired with a name. The form closes here,
            ' unlike the later no-records path, which leaves it open.
            If Dgv_Display.RowCount = 0 Then

                EndProgressBar()
                MessageBox.Show("A/cs with no transactions: No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
                Exit Sub
            End If

            Try
                ' A FullName with a backslash or forward slash means the active workbook is saved on disk, and the
                ' result then goes to a new workbook. An unsaved workbook receives the sheet
                ' itself.
                If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                    ' Workbooks.Add makes the new workbook active, so the sheet added next goes
                    ' into it.
                    Globals.ThisAddIn.Application.Workbooks.Add()
                Else

                End If

                ' The new sheet is inserted after the active sheet and becomes active, so each
                ' later ActiveSheet reference targets the result sheet.
                Dim newwrk As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shn As String = GFName
                Try
                    ' If naming fails, the sheet keeps Excel's default name and the export
                    ' continues.
                    Dim namw As String = ListOfSheetNames(shn)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = namw
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                For i As Integer = 0 To Dgv_Display.Columns.Count - 1
                    ' The grid's header texts are written to row 1 here, because the clipboard
                    ' copy below leaves headers out.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()
                Next

                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    Dgv_Display.SelectAll()
                    ' SelectAll plus GetClipboardContent gives the whole grid as tab-separated
                    ' Unicode text, which Excel splits into cells on paste. This replaces the
                    ' user's clipboard contents, and Clear empties it afterwards.
                    Dim d As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(d, TextDataFormat.UnicodeText)
                    ' The target range starts at A2, under the header, and spans RowCount rows, so
                    ' 10 grid rows end at row 11. The end column letter comes from ConvertToLetter
                    ' of the column count.
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' From here on, later steps reach the sheet only through ActiveSheet.
                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, freezing panes keeps the header row visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Any used column wider than 80 after autofit is capped at 80.
                For ss As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ss + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ss + 1).select()
                Next

                Try
                Catch ex As Exception
                End Try
                Try
                    ' Columns are deleted from right to left so each letter still names its pasted
                    ' grid column: E is credit, D is debit and C is the unfilled column 2.
                    ' Afterwards B holds the opening amount, and C and D hold the two closing
                    ' columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete
                Catch ex As Exception
                End Try
                Try
                    ' Deleting every row whose opening cell is blank drops the rows blanked for
                    ' movement and the Profit & Loss A/c row. SpecialCells raises an error when no
                    ' blank cell exists, and the empty handler absorbs it.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception
                End Try

                Try
                    ' Once filtering is done, the opening column is removed. B then holds the
                    ' closing values that had a minus sign, without the sign, and C holds the
                    ' rest.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete
                Catch ex As Exception
                End Try

                Try
                    ' Removes the first row under the header only when it holds no account name.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").EntireRow.Delete
                    End If
                Catch ex As Exception
                End Try

                Try
                Catch ex As Exception
                End Try

                Try
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                    ' Comma style is applied to both remaining amount columns.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    ' Both calls share one handler, so a failure in the first skips the second.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    ' Selecting B2:G2 as whole columns right-aligns columns B to G, which covers
                    ' the two amount columns.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try

                ' Alerts are turned off so that deleting the sheet below does not ask for
                ' confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Try
                    ' An empty A2 means no account qualified. The active result sheet is the one
                    ' deleted.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Delete
                        EndProgressBar()
                        MessageBox.Show("A/cs with no transactions: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("A/cs with no transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            MessageBox.Show("A/cs with no transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' Every path that does not exit early reaches this line, including both handlers, so the
        ' progress bar is stopped even after an error message.
        EndProgressBar()
    End Sub

End Class
