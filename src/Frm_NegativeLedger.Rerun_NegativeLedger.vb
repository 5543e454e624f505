' Fetches a negative-ledger report through Response_TallyRequest and parses the returned XML into
' Dgv_Display rows of ledger name, debit and credit. It then copies those rows to a new Excel
' worksheet and formats it. The grid passes data from the parser to the sheet: an empty grid ends
' the run with a message, and otherwise its contents reach the sheet through the clipboard.
' RequestXML must be set before the request is made. GFName is later used to name the sheet and to
' find it for removal if it turns out empty. Failure paths end the progress bar and show a message
' before leaving.
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml

Partial Public Class Frm_NegativeLedger
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_NegativeLedger()
        Try

            ' Every Exit Sub below calls EndProgressBar first, so the bar started here does not
            ' stay open after an early return.
            Call STartProgressBar()
            Dim responseData As String = Nothing
            RequestXML = Nothing
            Try
                RequestXML = gReSecFld
                responseData = Nothing
                ' An exception from the request itself lands in the catch below, which reports a
                ' connection error and stops the run.
                responseData = Response_TallyRequest()
                Try
                    ' If the response is Nothing, Replace throws and the empty catch leaves
                    ' responseData as Nothing, so the check further down ends the run.
                    responseData = responseData.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception

                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' An empty response also stops here, because in VB an empty string compares equal to
            ' Nothing.
            If responseData = Nothing Then

                Call EndProgressBar()
                Exit Sub

            End If

            Try
                Dim doc As XmlDocument = New XmlDocument
                Try
                    doc.Load(New StringReader(responseData))
                Catch ex As Exception
                    ' When the text cannot be parsed directly, GetNewXMLFile is given the raw
                    ' response and the document is loaded from test_Db.XML under pfFolderPath
                    ' instead. If that also fails, the outer catch reports it.
                    Call GetNewXMLFile(responseData)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path /ENVELOPE matches only the document root, and only when the
                ' root is named ENVELOPE, so this loop runs at most once.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim SecCount As String = ""
                Dim voucherNumber As String = ""
                Dim LedgerName As String = ""
                For Each info As XmlNode In nodes

                    Dim voucherCount As Integer = 0

                    Dim ledgerNodes As XmlNodeList = info.SelectNodes("DSPACCNAME")

                    For Each ledgernode As XmlNode In ledgerNodes

                        LedgerName = ""
                        Try
                            ' A ledger without DSPDISPNAME gets an empty name and the loop keeps
                            ' going.
                            LedgerName = ledgernode.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim TrancNodes As Integer = 0
                        Dim accountNodes As XmlNodeList = info.SelectNodes("DSPACCINFO")

                        For Each vouchernode As XmlNode In accountNodes
                            ' The nth DSPACCNAME is paired with the nth DSPACCINFO by position:
                            ' this loop walks every DSPACCINFO in the envelope and acts only where
                            ' TrancNodes equals voucherCount. For names A, B and infos X, Y, A
                            ' takes X's amounts on pass 0 and B takes Y's on pass 1.
                            If voucherCount <> TrancNodes Then

                            Else

                                ' If an amount node is missing, its cell is left empty.
                                Dim Debit As String = Nothing
                                Dim Credit As String = Nothing

                                Try
                                    Debit = vouchernode.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText
                                Catch ex As Exception
                                End Try

                                Try
                                    Credit = vouchernode.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                ' GFName is set only when a row is reached; it later feeds
                                ' ListOfSheetNames and the lookup of the sheet deleted at the end.
                                GFName = "NegativeLedgers"
                                Try
                                    ' Rows are appended, and this method does not clear
                                    ' Dgv_Display first, so rows already in the grid are exported
                                    ' too.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                    ' Minus signs are stripped so both columns show magnitudes;
                                    ' for example -1500.00 becomes 1500.00.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = If(Debit, "").Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = If(Credit, "").Replace("-", "")
                                Catch ex As Exception

                                End Try

                            End If
                            TrancNodes += 1
                        Next
                        voucherCount += 1
                    Next

                Next

            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show("Negative Ledgers: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Zero rows can mean no matching nodes were found or every row add failed.
            If Dgv_Display.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show("Negative Ledgers: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Passing the active sheet as the Before argument inserts the new sheet to its left.
            ' The new sheet becomes active, and every later ActiveSheet call targets it.
            Dim ObjWorkSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim all As String = GFName

            Try
                ' If naming fails, the sheet keeps the name Excel gave it.
                Dim sheetname As String = ListOfSheetNames(all)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
            Catch ex As Exception

            End Try

            Try
                Call Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 receives the grid's column headers, so the pasted data must start on row 2.
            For i As Integer = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns.Item(i).HeaderText.ToString()
            Next
            Dim oWB As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            oWB.range("A1", misValue).EntireRow.Font.Bold = True

            ' Headers are left out of the copy because row 1 already holds them.
            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            Dgv_Display.SelectAll()
            Dim dataObj As DataObject = Dgv_Display.GetClipboardContent()
            ' GetClipboardContent yields tab-separated text, which Excel splits into cells on
            ' paste.
            Dim TextData As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(TextData, TextDataFormat.UnicodeText)
            ' The target runs from A2 to the last grid column on row RowCount + 1, with
            ' ConvertToLetter giving that column's letter; 3 columns and 10 rows give A2:C11.
            oWB.range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), misValue).Select()
            oWB.Paste()
            ' Clearing the clipboard removes the grid text so it is not left behind after the
            ' export.
            Clipboard.Clear()
            releaseObject1(oWB)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' A column wider than 80 after autofit is capped at 80 and set to wrap, so long ledger
            ' names make rows taller instead of columns wider.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            Try
                ' Columns are deleted from F leftward so each letter still refers to its original
                ' column; deleting D first would shift E and F left by one. Each delete has its
                ' own Try so one failure does not skip the rest.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                ' B and C hold the debit and credit amounts pasted from grid cells 1 and 2, so
                ' they get the Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' Names in column A are left-aligned, while the amount columns from B to E are
                ' right-aligned below.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' The header row is centred last so it overrides the column alignments just
                ' applied.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Call EndProgressBar()

            ' Alerts are turned off so the Delete below does not prompt. Finally restores both
            ' flags on every path through this block, including the early Exit Sub.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' After a normal run A1 holds the first header, so an empty A1 means nothing was
                ' written and the sheet found under GFName is removed.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    Call EndProgressBar()
                    MessageBox.Show("Negative Ledger: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception

            Finally
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        Catch ex As Exception

            ' This catches failures not handled above, such as adding the worksheet or copying
            ' through the clipboard.
            Call EndProgressBar()

            MessageBox.Show("Negative Ledger: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Call EndProgressBar()

        End Try
    End Sub
End Class
