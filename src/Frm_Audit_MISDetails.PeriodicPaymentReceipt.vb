' Fetches a periodic register from Tally over XML for the April-to-March span bounded by gReMinVal
' and gReMaxVal. It turns each account's current-year and previous-year closing balances and its
' variance into a grid row, then writes the grid to a new worksheet in the active Excel workbook.
' The request travels through the shared RequestXML and gReSecFld fields. The response is cleaned
' of encoded line breaks and quotes, parsed, and walked account by account, and the rows reach
' Excel as tab-separated text pasted through the clipboard under a header row. Afterwards an
' activity-log entry is recorded, four value columns are dropped, the sheet is formatted and
' filtered, and the XML file used as a parse fallback is removed.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Public Sub PeriodicPaymentReceipt()
        ' The grid is emptied first so rows from an earlier run do not mix with this one, because
        ' the row count later decides between the no-records sheet and the data sheet.
        Me.DGV_PeriodicPaymentReceipt.Rows.Clear()
        Me.DGV_PeriodicPaymentReceipt.DataSource = Nothing

        ' Screen updating stays off while the sheet is built, and only the outer error handler
        ' turns it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim _Str_TallyResponce As String = Nothing
            RequestXML = Nothing

            Try
                ' The two requests differ only in EXPLODEFLAG, which the gateway option sends and
                ' the custom option leaves out. Both cover 01-Apr of gReMinVal to 31-Mar of
                ' gReMaxVal. If neither option is checked, RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA PeriodicRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA PeriodicRegister"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & gReMaxVal & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA PeriodicRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA PeriodicRegister"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & gReMaxVal & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                ' The request is kept in gReSecFld so it can later be copied into the activity-log
                ' field ALgReSecFld.
                gReSecFld = RequestXML

                _Str_TallyResponce = Nothing
                ' Response_TallyRequest takes no argument, and RequestXML is set just before it
                ' runs. An exception from it reaches the catch below, which reports a connection
                ' error and leaves the method.
                _Str_TallyResponce = Response_TallyRequest()
                Try
                    ' If the response is Nothing, Replace throws and the empty catch keeps it
                    ' Nothing, so the check further down still exits.
                    _Str_TallyResponce = _Str_TallyResponce.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic a String compared with = Nothing also equals an empty string, so an
            ' empty response exits here too, with no sheet and no message.
            If _Str_TallyResponce = Nothing Then    '' IF NO DATA AVAILABLE THEN EXIT 
                Exit Sub
            End If
            '****  REMOVE 
            Try
                Dim strTest As String = _Str_TallyResponce
                ' Strips encoded carriage returns, line feeds and quote characters from the raw
                ' text before parsing; for example A&#13;&#10;B becomes AB. A failure here keeps
                ' the uncleaned response.
                Dim regEx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim sTrimmedSource As String = regEx.Replace(strTest, "")
                _Str_TallyResponce = sTrimmedSource
            Catch ex As Exception

            End Try
            '****

            Dim Doc As XmlDocument
            Try
                Doc = New XmlDocument()
                Try
                    Doc.Load(New StringReader(_Str_TallyResponce))
                Catch ex As Exception
                    ' If the in-memory parse fails, the response is loaded again from this
                    ' fixed path. The file there is deleted near the end of the method. A
                    ' failure on this second load lands in the catch below, which passes the
                    ' error on to the outer handler.
                    GetNewXMLFile(_Str_TallyResponce)
                    Doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The path is absolute, so it yields the root only when the root is named
                ' ENVELOPE. Any other root gives an empty list, and the grid stays empty.
                Dim SelectEnvNodes As Xml.XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")
                ' These are declared outside the loops but reset before each read, so a missing
                ' child leaves an empty string rather than the previous account's value.
                Dim VarianceAmt As String = ""
                Dim VarianceAmtPercentage As String = ""
                Dim VarPerc As String = ""
                Dim PrevYrDr As String = ""
                Dim PrevYrCr As String = ""
                Dim DispName As String = ""
                For Each section As XmlNode In SelectEnvNodes
                    Dim CountVariance = 0
                    Dim SelectTCKname As XmlNodeList = section.SelectNodes("TNETSAACCNAME")
                    For Each itemName As XmlNode In SelectTCKname
                        DispName = ""
                        Try
                            ' A missing TNETSADISPNAME child makes SelectSingleNode return
                            ' Nothing, and reading InnerText then throws. The empty catch keeps
                            ' DispName empty, and the same pattern guards every field read below.
                            DispName = itemName.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim CountPerVarDepLeg = 0
                        CountVariance = 0
                        ' The balance and variance nodes are siblings of the account-name node.
                        ' These paths, and the two below, take only the one that follows this
                        ' account name before the next account name, so each account gets its own.
                        Dim SelectTCKcity As XmlNodeList = itemName.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBCURRYRBAL][1][self::TNETSATBCURRYRBAL]/TNETSATBCURRYRCLBAL")
                        ' A row is written only in the innermost loop. An account therefore adds
                        ' nothing unless it has a current-year block, a previous-year block and a
                        ' variance node. Each TNETSATBCURRYRCLBAL child repeats the inner loops.
                        For Each itemcity As XmlNode In SelectTCKcity
                            Dim CurrYrDr As String = Nothing
                            Dim CurrYrCr As String = Nothing
                            Try
                                CurrYrDr = itemcity.SelectSingleNode("TNETSATBCURRYRCLDRBAL").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                CurrYrCr = itemcity.SelectSingleNode("TNETSATBCURRYRCLCRBAL").InnerText
                            Catch ex As Exception

                            End Try

                            Dim SelectTCKdist As XmlNodeList = itemName.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBPREVYRBAL][1][self::TNETSATBPREVYRBAL]/TNETSATBPREVYRCLBAL")
                            For Each itemdist As XmlNode In SelectTCKdist
                                PrevYrDr = ""
                                PrevYrCr = ""
                                Try
                                    PrevYrDr = itemdist.SelectSingleNode("TNETSATBPREVYRCLDRBAL").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    PrevYrCr = itemdist.SelectSingleNode("TNETSATBPREVYRCLCRBAL").InnerText
                                Catch ex As Exception

                                End Try

                                ' The [1] step keeps at most one variance node per account, so
                                ' this loop runs zero or one time for each previous-year entry.
                                Dim Variance As XmlNodeList = itemName.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBVARIANCE][1][self::TNETSATBVARIANCE]")
                                For Each itemVariance As XmlNode In Variance
                                    ' A variance node becomes a row only when the two counters
                                    ' match. Both restart for each account; CountPerVarDepLeg
                                    ' advances on every variance node visited, and CountVariance
                                    ' advances once per previous-year block. With the account's
                                    ' one previous-year block, its one TNETSATBVARIANCE node
                                    ' gives the row.
                                    If CountVariance <> CountPerVarDepLeg Then
                                        CountPerVarDepLeg = CountPerVarDepLeg + 1
                                        Continue For
                                    End If
                                    VarianceAmt = ""
                                    VarianceAmtPercentage = ""
                                    VarPerc = ""
                                    Try
                                        VarianceAmt = itemVariance.SelectSingleNode("TNETSATBVARIANCEAMT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        VarianceAmtPercentage = itemVariance.SelectSingleNode("TNETSATBVARIANCEPERCANTAGE").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        VarPerc = itemVariance.SelectSingleNode("TNETSATBVARIANCEPERC").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' GFName is read later for the worksheet name and the activity
                                    ' log.
                                    GFName = "LL_PeriodicPymtRcpt"

                                    Try
                                        ' Cells are filled by index in this order: name,
                                        ' current-year debit, current-year credit, previous-year
                                        ' debit, previous-year credit, variance amount, variance
                                        ' percentage, then VarPerc. The column deletions below
                                        ' rely on this order.
                                        Me.DGV_PeriodicPaymentReceipt.Rows.Add()
                                        Me.DGV_PeriodicPaymentReceipt.Rows(Me.DGV_PeriodicPaymentReceipt.RowCount - 1).Cells(0).Value = DispName
                                        ' If turns a Nothing debit into an empty string. Only this
                                        ' column loses its minus sign, so -1500.00 becomes
                                        ' 1500.00, while the other columns are kept as read.
                                        Me.DGV_PeriodicPaymentReceipt.Rows(Me.DGV_PeriodicPaymentReceipt.RowCount - 1).Cells(1).Value = If(CurrYrDr, "").Replace("-", "")
                                        Me.DGV_PeriodicPaymentReceipt.Rows(Me.DGV_PeriodicPaymentReceipt.RowCount - 1).Cells(2).Value = CurrYrCr
                                        Me.DGV_PeriodicPaymentReceipt.Rows(Me.DGV_PeriodicPaymentReceipt.RowCount - 1).Cells(3).Value = PrevYrDr
                                        Me.DGV_PeriodicPaymentReceipt.Rows(Me.DGV_PeriodicPaymentReceipt.RowCount - 1).Cells(4).Value = PrevYrCr
                                        Me.DGV_PeriodicPaymentReceipt.Rows(Me.DGV_PeriodicPaymentReceipt.RowCount - 1).Cells(5).Value = VarianceAmt
                                        Me.DGV_PeriodicPaymentReceipt.Rows(Me.DGV_PeriodicPaymentReceipt.RowCount - 1).Cells(6).Value = VarianceAmtPercentage
                                        Me.DGV_PeriodicPaymentReceipt.Rows(Me.DGV_PeriodicPaymentReceipt.RowCount - 1).Cells(7).Value = VarPerc
                                    Catch ex As Exception

                                    End Try
                                    CountPerVarDepLeg = CountPerVarDepLeg + 1
                                Next
                                CountVariance = CountVariance + 1
                            Next
                        Next
                    Next
                Next
            Catch ex As Exception
                ' Parse errors end the progress bar here and go on to the outer handler,
                ' which shows the message.
                EndProgressBar()
                Throw
            End Try

            ' GFName is set again here so it holds this value even when no variance node was
            ' reached and the assignment inside the loop never ran.
            GFName = "LL_PeriodicPymtRcpt"
            Try
                ' The activity log is written only when TCAAT_Rerun_Status is not exactly Yes; on
                ' a rerun this branch does nothing.
                If TCAAT_Rerun_Status = "Yes" Then

                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ' The AL fields take this run's function name, first field and request just
                    ' before TCAAT_AddTo_Table(1) is called.
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ' The workbook and sheet names are read before the output sheet is added,
                        ' so they describe the sheet that was active when the run started.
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
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try
            If Me.DGV_PeriodicPaymentReceipt.RowCount = 0 Then
                ' Passing only the second argument places the new sheet after the active one. The
                ' new sheet then becomes active, so every later ActiveSheet call works on it.
                Dim NewWrkBk As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                '>>>>>>
                Dim SheetName As String = GFName
                Try
                    Dim ListOfSheetName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & ListOfSheetName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Exit Sub ends the run before the column deletions, formatting and file
                    ' removal. If any step in this block throws, the empty catch lets the run fall
                    ' through to those steps on the new sheet.
                    Exit Sub
                Catch
                End Try
            Else
                Dim NewWrkBk As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                '>>>>>>
                Dim SheetName As String = GFName
                Try
                    Dim ListOfSheetName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & ListOfSheetName
                Catch
                End Try

                '<<<<<<
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                For iCol As Integer = 0 To DGV_PeriodicPaymentReceipt.Columns.Count - 1
                    ' Row 1 receives the grid's header texts in grid column order.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1) = DGV_PeriodicPaymentReceipt.Columns(iCol).HeaderText.ToString
                Next
                '=====================
                Dim _Excel As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim _Missing As Object = Missing.Value
                With _Excel
                    .Range("A1", _Missing).EntireRow.Font.Bold = True
                    Dim rng As String
                    ' Header text is left out of the copy because row 1 already holds it, so the
                    ' paste fills data rows only.
                    DGV_PeriodicPaymentReceipt.ClipboardCopyMode =
                        DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    Me.DGV_PeriodicPaymentReceipt.SelectAll()
                    ' SelectAll followed by GetClipboardContent yields the selected cells as
                    ' tab-separated Unicode lines, which Excel splits into cells on paste.
                    Dim sThisInsertString As String =
                        TryCast(Me.DGV_PeriodicPaymentReceipt.GetClipboardContent().
                        GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(sThisInsertString,
                        TextDataFormat.UnicodeText)

                    ' The target starts at A2, below the headers, and ends at row RowCount + 1, so
                    ' 10 grid rows end on row 11. Its last column comes from ConvertToLetter of
                    ' the column count.
                    .Range("A2:" & ConvertToLetter(DGV_PeriodicPaymentReceipt.ColumnCount) & (DGV_PeriodicPaymentReceipt.RowCount + 1), _Missing).
                        Select()
                    .Paste()
                    ' Clearing the clipboard after the paste means the copied grid text is not
                    ' left on it.
                    Clipboard.Clear()
                End With

                releaseObject1(_Excel)
                '-----------------------------------------------------
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' With row 2 selected, FreezePanes keeps row 1 fixed while the data scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Every used column wider than 80 is cut to 80 and set to wrap, so long text wraps
                ' instead of stretching the sheet.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If
            '-----------------------------------------------------
            Try
                ' Deleting from right to left keeps the letters of the columns still to be deleted
                ' in place. Removing G, F, E and D drops variance percentage, variance amount,
                ' previous-year credit and previous-year debit. VarPerc then moves from H to D,
                ' leaving name, current-year debit, current-year credit and VarPerc.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Delete()
            Catch ex As Exception

            End Try
            Try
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
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                ' Comma is the built-in Excel style with thousands separators, applied here to the
                ' current-year debit column.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' B to G are right-aligned, though after the deletions only B to D hold grid data.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 adds filter buttons across the header row of the data block.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' If the first five cells of row 2 are all empty, the whole sheet is cleared and
                ' reset to No Records Found. Column E is checked too, though after the deletions
                ' the data runs only to D.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            '-----------------------------------------------------

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            '-----------------------------------------------------

            Try
                '------------------------------------------
                '' DELETE  XML
                '------------------------------------------
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    ' Removes the fallback XML file. The existence check covers runs where the
                    ' in-memory parse succeeded and the file may not be there.
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Reached by errors rethrown from the parse block and by any other error not caught
            ' locally. It ends the progress bar, shows the message and turns screen updating back
            ' on.
            EndProgressBar()
            MessageBox.Show("Periodic Payments & Receipts: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try

    End Sub
End Class
