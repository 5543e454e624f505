' Reruns the "accounts squared off during the year" report: it sends the request held in gReSecFld
' to Tally, parses the XML reply into Dgv_Display, and copies the surviving rows to a new Excel
' worksheet. Account names (DSPACCNAME) and their amounts (DSPACCINFO) are matched by position
' within each ENVELOPE. A row stays only when debit equals credit and there are no opening or
' closing amounts. Rows that fail the test are blanked in the grid rather than removed, and are
' deleted later on the sheet by finding blank cells in column A. Each exit path, whether early or
' on error, turns Excel screen updating back on and ends the progress bar.
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.IO

Partial Public Class Frm_AccSquared
    Inherits System.Windows.Forms.Form


    Sub Rerun_Squared()
        With Globals.ThisAddIn.Application
            ' Screen updating stays off for the whole run and is restored on each exit path below,
            ' so a new early return must restore it too.
            .ScreenUpdating = False
        End With
        Call Me.Dgv_Display.Rows.Clear()

        Dim TallyResponse As String = Nothing
        RequestXML = Nothing
        Try
            Call STartProgressBar()
            ' Response_TallyRequest reads the request from RequestXML, so the saved request in
            ' gReSecFld must be assigned first.
            RequestXML = gReSecFld
            TallyResponse = Nothing
            TallyResponse = Response_TallyRequest()
            Try
                ' Replace on a Nothing response throws, and the Catch absorbs it, so a missing
                ' reply reaches the emptiness check below instead of the connection-error handler.
                TallyResponse = TallyResponse.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()
            With Globals.ThisAddIn.Application
                .ScreenUpdating = True
            End With
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            ' HttpReplace is called a second time here, outside the request Try, so it also runs
            ' after a response whose clean-up threw.
            HttpReplace()
        Catch ex As Exception

        End Try
        ' For a String, "= Nothing" is true for both a Nothing and a zero-length response, so
        ' either case ends the run without a message.
        If TallyResponse = Nothing Or TallyResponse = Nothing Then
            Call EndProgressBar()
            With Globals.ThisAddIn.Application
                .ScreenUpdating = True
            End With
            Exit Sub
        End If

        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.Load(New IO.StringReader(TallyResponse))
            Dim xmlNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim HeadAcc As String = ""
            Dim CloAmt As String = ""
            Dim OpenAmt As String = ""

            ' Each ENVELOPE holds a list of DSPACCNAME nodes followed by a parallel list of
            ' DSPACCINFO nodes. Counter i gives the position of the current name.
            For Each xmlNod As XmlNode In xmlNodes
                Dim i As Integer = 0
                Dim DampNode As XmlNodeList = xmlNod.SelectNodes("DSPACCNAME")
                For Each ELedgerNode As XmlNode In DampNode
                    HeadAcc = ""
                    Try
                        HeadAcc = ELedgerNode.SelectSingleNode("DSPDISPNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Dim j As Integer = 0
                    Try
                        Dim xmlNodes1 As XmlNodeList = xmlNod.SelectNodes("DSPACCINFO")
                        For Each ELedgerNode1 As XmlNode In xmlNodes1
                            ' The i-th name is paired with the i-th info node. For the third name
                            ' (i = 2), infos 0 and 1 are skipped as j counts up to 2, info 2 is
                            ' processed, and every later info is passed over because j is then
                            ' greater than i.
                            If Not i = j Then
                                j += 1
                                Continue For
                            End If


                            Dim DRAMT As String = Nothing
                            Dim OpAMT As String = Nothing
                            Dim CrAMT As String = Nothing
                            Dim ClAMT As String = Nothing

                            Try
                                OpAMT = ELedgerNode1.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                DRAMT = ELedgerNode1.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                            Catch ex As Exception

                            End Try

                            Try
                                CrAMT = ELedgerNode1.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                ClAMT = ELedgerNode1.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                            Catch ex As Exception

                            End Try

                            ' Opening and closing amounts are split by sign. A value containing
                            ' "-" goes, without the sign, to the first column of its pair (1 or
                            ' 5), and any other value goes to the second (2 or 6). The sign is
                            ' also stripped from the debit so that its text can equal the credit.
                            With Me.Dgv_Display
                                .Rows.Add()
                                .Rows(.RowCount - 1).Cells(0).Value = HeadAcc
                                If OpAMT IsNot Nothing AndAlso OpAMT.Contains("-") Then
                                    .Rows(.RowCount - 1).Cells(1).Value = OpAMT.Replace("-", "")
                                Else
                                    .Rows(.RowCount - 1).Cells(2).Value = OpAMT
                                End If
                                .Rows(.RowCount - 1).Cells(3).Value = DRAMT.Replace("-", "")
                                .Rows(.RowCount - 1).Cells(4).Value = CrAMT
                                If ClAMT.Contains("-") Then
                                    .Rows(.RowCount - 1).Cells(5).Value = ClAMT.Replace("-", "")
                                Else
                                    .Rows(.RowCount - 1).Cells(6).Value = ClAMT
                                End If
                                ' A row is kept only when debit equals credit and all four opening
                                ' and closing cells are empty. For example, debit 5000.00 and
                                ' credit 5000.00 with no balances is kept, while debit 5000.00 and
                                ' credit 4000.00 is blanked. The row is blanked instead of removed
                                ' so the grid's row count and the clipboard block stay in step.
                                If .Rows(.RowCount - 1).Cells(3).Value = .Rows(.RowCount - 1).Cells(4).Value And _
                                    .Rows(.RowCount - 1).Cells(1).Value = "" And _
                                    .Rows(.RowCount - 1).Cells(2).Value = "" And _
                                    .Rows(.RowCount - 1).Cells(5).Value = "" And _
                                    .Rows(.RowCount - 1).Cells(6).Value = "" Then

                                Else
                                    .Rows(.RowCount - 1).Cells(0).Value = ""
                                    .Rows(.RowCount - 1).Cells(1).Value = ""
                                    .Rows(.RowCount - 1).Cells(2).Value = ""
                                    .Rows(.RowCount - 1).Cells(3).Value = ""
                                    .Rows(.RowCount - 1).Cells(4).Value = ""
                                    .Rows(.RowCount - 1).Cells(5).Value = ""
                                    .Rows(.RowCount - 1).Cells(6).Value = ""
                                End If

                                ' A kept row whose debit and credit are both empty had no movement
                                ' in the year, so it is blanked as well.
                                If .Rows(.RowCount - 1).Cells(3).Value = "" And _
                                   .Rows(.RowCount - 1).Cells(4).Value = "" Then
                                    .Rows(.RowCount - 1).Cells(0).Value = ""
                                    .Rows(.RowCount - 1).Cells(1).Value = ""
                                    .Rows(.RowCount - 1).Cells(2).Value = ""
                                    .Rows(.RowCount - 1).Cells(3).Value = ""
                                    .Rows(.RowCount - 1).Cells(4).Value = ""
                                    .Rows(.RowCount - 1).Cells(5).Value = ""
                                    .Rows(.RowCount - 1).Cells(6).Value = ""
                                End If
                            End With

                            j += 1
                        Next
                    Catch ex As Exception

                    End Try

                    i += 1
                Next

            Next

            With Me.Dgv_Display
                ' Column 0 holds the account name, and every amount column after it is
                ' right-aligned.
                For C As Integer = 1 To .Columns.Count - 1
                    .Columns(C).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

            End With


            GFName = "Acc_Squared"
            ' Blanked rows still count in RowCount, so this message appears only when no info node
            ' was processed at all.
            If Me.Dgv_Display.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show("A/cs Squard off during year: No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                With Globals.ThisAddIn.Application
                    .ScreenUpdating = True
                End With

                Me.Close()
                Exit Sub
            End If
            Try
                ' A saved workbook has a path separator in FullName. In that case the report goes
                ' into a new workbook. An unsaved one is reused.
                If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                    Globals.ThisAddIn.Application.Workbooks.Add()
                Else

                End If

                ' The first argument of Worksheets.Add is Before, so the new sheet is placed in
                ' front of the currently active sheet and becomes active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


                Dim TName As String = GFName
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(TName)
                Catch ex As Exception

                End Try


                Try
                    Delimiters()
                Catch ex As Exception

                End Try


                For i As Integer = 0 To Dgv_Display.Columns.Count - 1
                    ' Row 1 takes the grid's header texts, so the data is copied without headers
                    ' and pasted starting at A2.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Me.Dgv_Display.Columns(i).HeaderText.ToString
                Next
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    With Me.Dgv_Display
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        .SelectAll()
                        ' Selecting all cells and copying them as Unicode text gives a
                        ' tab-separated block. Pasting that block fills the sheet in one operation
                        ' instead of writing cell by cell.
                        Dim text As String = TryCast(.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(text, TextDataFormat.UnicodeText)
                    End With
                    ' The target range spans from A2 to the grid's last column and to row RowCount
                    ' + 1, which allows for the header row.
                    .Range("A2:" + ConvertToLetter(Dgv_Display.ColumnCount) + CStr(Dgv_Display.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlSheet)


                With Globals.ThisAddIn.Application.ActiveSheet
                    .Tab.ColorIndex = 33
                    .columns.autofit
                    .UsedRange.verticalalignment = Excel.XlVAlign.xlVAlignTop
                    .UsedRange.horizontalalignment = Excel.XlHAlign.xlHAlignLeft
                    .columns("A").horizontalalignment = Excel.XlHAlign.xlHAlignLeft
                End With

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, freezing panes keeps the header row visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.Freezepanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()




                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .verticalalignment = Excel.XlVAlign.xlVAlignCenter
                    .horizontalalignment = Excel.XlHAlign.xlHAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                    .bold = True
                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' After autofit, any column wider than 80 is capped at 80 so that long account
                ' names do not make the sheet too wide.
                For C As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1).select
                Next
                Try
                    EmpCol()
                Catch ex As Exception

                End Try
                Try
                Catch ex As Exception

                End Try
                Try
                    ' This removes the rows blanked during parsing, which are the ones with an
                    ' empty account name. SpecialCells raises an error when there is no blank
                    ' cell, and the Catch absorbs it.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Catch ex As Exception

                End Try


                Try
                    ' Columns B and C are the opening amounts split by sign, and they get the
                    ' Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Try
                    ' Selecting B2:G2 and widening the selection to whole columns right-aligns
                    ' every amount column. This overrides the left alignment set on the used range
                    ' above.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                With Globals.ThisAddIn.Application
                    ' DisplayAlerts is turned off so that deleting an empty report sheet does not
                    ' prompt for confirmation.
                    .DisplayAlerts = False
                    .ScreenUpdating = False
                End With
                Try
                    ' An empty A2 after the blank rows are removed means no account qualified, so
                    ' the report sheet is deleted.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then
                        ' Only this sheet is deleted. A workbook added above for the report stays
                        ' open.
                        Globals.ThisAddIn.Application.ActiveSheet.Delete()

                        Call EndProgressBar()
                        MessageBox.Show("A/cs Squard off during year: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                        With Globals.ThisAddIn.Application
                            .ScreenUpdating = True
                        End With

                    End If


                Catch ex As Exception

                End Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = True
                    .ScreenUpdating = True
                End With

            Catch ex As Exception
                ' A failure while parsing or while building the sheet is reported here. Execution
                ' then continues to the EndProgressBar calls below, which may run more than once.
                Call EndProgressBar()
                With Globals.ThisAddIn.Application
                    .ScreenUpdating = True
                End With
                MessageBox.Show("A/cs Squard off during year: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            Call EndProgressBar()
        Catch ex As Exception
            ' The outer handler catches errors from the Tally request section that escape its own
            ' handler, such as a failure inside EndProgressBar or the message box.
            MessageBox.Show("A/cs Squard off during year: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            With Globals.ThisAddIn.Application
                .ScreenUpdating = True
            End With
        End Try

        Call EndProgressBar()


    End Sub

End Class
