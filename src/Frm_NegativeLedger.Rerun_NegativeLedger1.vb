' Sends the request held in gReSecFld through GlobalVariable1.Response_TallyRequest, parses the
' XML reply and fills Dgv_Display with one row per ledger: its name, then its closing debit and
' credit amounts without sign. The grid is then copied through the clipboard into a new worksheet
' placed after the active one and named from GFName via ListOfSheetNames. That sheet is then
' formatted with a bold header row, a frozen first row and columns capped at width 80, with
' columns D to F removed and B and C in Comma style. Screen updating is off while this runs, and
' each exit that shows a message turns it back on first.
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_NegativeLedger
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_NegativeLedger1()

        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim ThisCy As String = Nothing
        ThisCy = NLYearStartYear + 1
        Try
        STartProgressBar()
        Dim Return_XML As String = Nothing
        RequestXML = Nothing
        Try
            RequestXML = gReSecFld
            Return_XML = Nothing
            ' RequestXML must be set before this call; any exception from the request is reported
            ' as a connection error and ends the method.
            Return_XML = GlobalVariable1.Response_TallyRequest()
            Try
                ' Strips every "?" from the reply before parsing. If the reply is Nothing, Replace
                ' throws, and the empty Catch lets Nothing reach the check further down.
                Return_XML = Return_XML.Replace("?", "")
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


        ' For a String, VB's = Nothing is also true for an empty string, so both a missing and an
        ' empty reply end the run here without a message.
        If Return_XML = Nothing Then
            EndProgressBar()

            Exit Sub
        End If
        Try

            Dim xmlDoc As New XmlDocument()
        Try
            xmlDoc.Load(New IO.StringReader(Return_XML))
        Catch ex As Exception
            ' When the text does not parse, GetNewXMLFile is given the raw reply and the document
            ' is loaded from test_Db.XML under pfFolderPath instead; a failure there falls to the
            ' Catch that shows the Negative Ledgers message.
            GetNewXMLFile(Return_XML)
            xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
        End Try
        ' Within each ENVELOPE, the DSPACCNAME and DSPACCINFO nodes form two sibling lists that
        ' the loops below pair by position.
        Dim xRoot As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim Paramt As String = ""
            Dim Valuet As String = ""
            Dim CurLedName As String = ""

            For Each JTmpNode As XmlNode In xRoot
                ' Counts the DSPACCNAME nodes seen so far in this envelope; it restarts at zero
                ' for each envelope.
                Dim m_PvALTNUM As Integer = 0

                Dim JTmpCND As XmlNodeList = JTmpNode.SelectNodes("DSPACCNAME")
                For Each pCND As XmlNode In JTmpCND
                    CurLedName = ""
                    Try
                        CurLedName = pCND.SelectSingleNode("DSPDISPNAME").InnerText
                    Catch ex As Exception

                    End Try


                    Dim m_PLNUMBER As Integer = 0


                    ' Every DSPACCINFO is walked for each name, but only the one at the same
                    ' position as the name is used. With names A, B and infos I0, I1, A (index 0)
                    ' takes I0 and B (index 1) takes I1. An info without a matching name is never
                    ' shown.
                    Dim JTmpSubCND As XmlNodeList = JTmpNode.SelectNodes("DSPACCINFO")
                    For Each pSND As XmlNode In JTmpSubCND
                        If m_PvALTNUM = m_PLNUMBER Then

                        Dim DYr As String = Nothing
                        Dim CrYr As String = Nothing
                        Try
                            ' A missing amount node makes SelectSingleNode return Nothing, so
                            ' InnerText throws and the amount stays Nothing.
                            DYr = pSND.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText


                        Catch ex As Exception

                        End Try
                        Try
                            CrYr = pSND.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText


                        Catch ex As Exception

                        End Try

                        ' GFName is set only when a row is built, which the empty-grid check below
                        ' relies on before GFName is used to name and later find the sheet.
                        GFName = "NegativeLedgers_Custom"


                        Try
                            Dgv_Display.Rows.Add()
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = CurLedName
                            ' Removing "-" shows amounts without a sign, so "-1500.00" becomes
                            ' "1500.00". If a balance node was missing, its cell is left
                            ' empty.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = If(DYr, "").Replace("-", "")
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = If(CrYr, "").Replace("-", "")
                        Catch ex As Exception

                        End Try

                        End If

                        m_PLNUMBER += 1

                    Next


                    m_PvALTNUM += 1
                Next
            Next


        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Negative Ledgers: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
        ' An empty grid ends the run before any worksheet is created.
        If Dgv_Display.RowCount = 0 Then
            EndProgressBar()
            MessageBox.Show("Negative Ledgers: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        Dim objws As Object

        ' Add with only the After argument inserts the new sheet right after the active one and
        ' makes it active, which is why the rest of the method works on ActiveSheet.
        objws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

        Dim xlr As String = GFName
        Try
            ' If naming fails, the sheet keeps the name Excel gave it.
            Dim GTN1 As String = ListOfSheetNames(xlr)
            Globals.ThisAddIn.Application.ActiveSheet.Name = GTN1
        Catch

        End Try



        Try
            Delimiters()
        Catch ex As Exception

        End Try


        ' Row 1 takes the grid's column headers, so the data starts at row 2.
        For i = 0 To Dgv_Display.Columns.Count - 1

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString

        Next

        Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

        With xlSheet
            With .Range("A1")
                With .EntireRow.Font
                    .Bold = True
                End With
            End With
        End With


        ' Headers are left out of the copied text because row 1 already holds them.
        ' GetClipboardContent gives the selected cells as tab-separated Unicode text, which Paste
        ' splits into cells.
        Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Dim clb As String
        Dgv_Display.SelectAll()
        clb = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
        Clipboard.SetText(clb, TextDataFormat.UnicodeText)
        With xlSheet
            ' The target runs from A2 down to row RowCount + 1 because of the header row; with 10
            ' grid rows it ends at row 11.
            .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
            .Paste()
        End With
        ' Clearing afterwards keeps the grid text from staying on the user's clipboard.
        Clipboard.Clear()
        releaseObject1(xlSheet)


        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

        ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        ' Each used column is selected in turn. One wider than 80 after autofit is held at 80 and
        ' wraps its text instead.
        For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
        Next
        Try
        ' Columns are deleted right to left, F then E then D, so each delete leaves the letters of
        ' the ones still to go unchanged. Each has its own Try, so one failure does not stop the
        ' rest.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
        Catch ex As Exception

        End Try
        Try
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
            ' Columns B and C hold the debit and credit amounts, so they get the Comma number
            ' style.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Globals.ThisAddIn.Application.Selection.entirecolumn.select
        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
        Globals.ThisAddIn.Application.Selection.entirecolumn.select
        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try
        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        ' Alerts are off so that the Delete below removes the sheet without Excel asking for
        ' confirmation.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            ' If A1 is empty after HormoniseColName and HormoniseWorksheetName run, the sheet
            ' named GFName is deleted and a no-records message is shown. Execution then continues
            ' to the header alignment below.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                Globals.ThisAddIn.Application.Worksheets(GFName).Delete
                EndProgressBar()
                MessageBox.Show("Negative Ledger: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.EntireRow.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try
        EndProgressbar()

    Catch ex As Exception

            ' Any other failure ends the progress bar, reports the message and restores screen
            ' updating.
            EndProgressBar()
            MessageBox.Show("Negative Ledger: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        EndProgressbar()
    End Try
End Sub


End Class
