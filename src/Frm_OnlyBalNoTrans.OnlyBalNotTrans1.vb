' Fetches a ledger-wise trial balance for one financial year from Tally and writes the ledgers
' whose debit and credit amounts are both empty to a new Excel worksheet with their closing
' balance. OnlyBalNotTrans1 sends an XML export request through Response_TallyRequest. It pairs
' each DSPACCNAME in the reply with the DSPACCINFO at the same position and fills Dgv_Display with
' opening, debit, credit and closing amounts, blanking rows that had movement. It then records an
' activity log entry unless the run is a rerun, and copies the grid to the sheet through the
' clipboard. Finally it deletes and reformats columns until only the account name and the
' sign-split closing balance remain, swallowing errors in most single steps so the sheet is built
' as far as possible.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_OnlyBalNoTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Relies on NoTransStartYear already holding the first year of the financial year to examine;
    ''' the grid is cleared so rows from an earlier run are not exported again.
    ''' </summary>
    Public Sub OnlyBalNotTrans1()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dgv_Display.Rows.Clear()
        Dim Results As String = Nothing
        RequestXML = Nothing

        Try

            Dim FinanceYear As String = Nothing
            ' Adding 1 gives the closing year, so a start year N yields a period from 01-Apr-N to
            ' 31-Mar-(N+1) in the request below.
            FinanceYear = NoTransStartYear + 1

            ' Opening balances and transactions are requested and netting is turned off, so debit
            ' and credit come back as separate DSPDRAMTA and DSPCRAMTA values; IsLedgerWise makes
            ' the report list ledgers rather than groups.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowNett>No</DSPShowNett><DSPShowOpening>Yes</DSPShowOpening><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE>" &
            "<REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD>  SET: IsLedgerWise :""Yes""</ADD><ADD> SET: SVFROMDATE :""01-Apr-" & NoTransStartYear & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & FinanceYear & """</ADD></REPORT></TDLMESSAGE>" &
            "</TDL></DESC></BODY></ENVELOPE>"
            ' The request text is kept in gReSecFld, from where it is copied into ALgReSecFld for
            ' the activity log further down.
            gReSecFld = RequestXML
            Results = Nothing
            Results = Response_TallyRequest()
            Try
                ' Question marks are stripped before XML parsing; if Results is Nothing the
                ' Replace throws, the error is absorbed, and the empty check below takes over.
                Results = Results.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' A failed request ends the method here, after stopping the progress bar and restoring
            ' screen updating, before any grid or sheet work.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception

        End Try

        ' For strings VB's = treats Nothing and "" as equal, so an empty reply also takes this
        ' branch.
        If Results = Nothing Or Results = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs with no transactions: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else

            Try
                Dim xmlDoc As New Xml.XmlDocument()
                xmlDoc.Load(New StringReader(Results))

                ' The XPath selects the root ENVELOPE itself, so the outer loop runs once for a
                ' well-formed reply.
                Dim xmlnode As Xml.XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim CurntDate As String = ""
                Dim ReportTitle As String = ""
                Dim CmpName As String = ""


                For Each nodes As Xml.XmlNode In xmlnode

                    Dim Itemarray() As String
                    Dim Incrementor As Integer = 0
                    ' DSPACCNAME and DSPACCINFO are sibling lists under ENVELOPE; Incrementor
                    ' counts names so each name is matched to the info node at the same position,
                    ' e.g. the third DSPACCNAME with the third DSPACCINFO.
                    For Each xn As Xml.XmlNode In nodes.SelectNodes("DSPACCNAME")

                        ReportTitle = ""
                        Try
                            ReportTitle = xn.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try


                        ' INcrmnt counts info nodes; only the one whose index equals Incrementor
                        ' is processed, so each name yields at most one grid row even though every
                        ' info node is visited for every name.
                        Dim INcrmnt As Integer = 0
                        Try
                            For Each xnrd As Xml.XmlNode In nodes.SelectNodes("DSPACCINFO")
                                If Incrementor <> INcrmnt Then
                                Else

                                    Dim OB As String = Nothing
                                    Dim CB As String = Nothing
                                    Dim Debit As String = Nothing
                                    Dim Credit As String = Nothing
                                    ' Each amount stays Nothing when its node is absent, because
                                    ' the exception from reading InnerText of a missing node is
                                    ' swallowed.
                                    Try
                                        OB = xnrd.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        Debit = xnrd.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        Credit = xnrd.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        CB = xnrd.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try


                                    ' Grid columns used here: 0 name, 1 opening balance, 2 never
                                    ' filled, 3 debit, 4 credit, 5 and 6 closing balance split by
                                    ' sign.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ReportTitle
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OB

                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = Debit
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = Credit
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = CB

                                    ' A row keeps its name and opening balance only when debit and
                                    ' credit are both empty (a missing node counts as empty, since
                                    ' Nothing = "" is True in VB); any movement blanks the whole
                                    ' row so the blank-opening-balance deletion on the sheet
                                    ' removes it later.
                                    If (Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "") Then
                                    Else

                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""

                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                    End If

                                    ' This runs after the blanking, so even a blanked row gets its
                                    ' closing amount back: a value containing "-" goes to column 5
                                    ' with the sign removed, any other to column 6 with column 5
                                    ' cleared. If CB is Nothing, Contains throws, the catch below
                                    ' ends the info loop for this name and the row stays as filled
                                    ' so far.
                                    If CB.Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = CB.Replace("-", "")

                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = CB.Replace("-", "")
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    End If

                                    ' The Profit & Loss A/c row is blanked completely, closing
                                    ' balance included, so it is removed along with the other
                                    ' blank rows.
                                    If (ReportTitle = "Profit & Loss A/c") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""

                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                    End If
                                End If
                                INcrmnt = INcrmnt + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Incrementor = Incrementor + 1
                    Next

                Next


                ' Starts at index 1 so the name column keeps its default alignment.
                For TextRC = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(TextRC).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                ' To repopulate
                GFName = "Acc_NoTrans_Cusotm"
                Try
                    ' When TCAAT_Rerun_Status is "Yes" nothing is logged; otherwise the log
                    ' globals below are filled before TCAAT_AddTo_Table(1) is called, and each
                    ' Excel lookup is guarded so a missing workbook or sheet leaves its global
                    ' unchanged.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else

                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = GFName

                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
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

                ''start dispaly code
                If Dgv_Display.RowCount = 0 Then
                    ' With no rows, a sheet is still added after the active one, named from GFName
                    ' through ListOfSheetNames, holding only a bold "No Records Found" in A1.
                    Dim newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim SheetName As String = GFName
                    Try

                        Dim SanitizedSheetName As String = ListOfSheetNames(SheetName)


                        Globals.ThisAddIn.Application.ActiveSheet.Name = SanitizedSheetName

                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                        Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        Exit Sub
                    Catch

                    End Try

                Else
                    Try
                        ' Worksheets.Add makes the new sheet the active one, which is why every
                        ' following call works through ActiveSheet.
                        Dim newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                        Dim SheetName As String = GFName

                        Try

                            Dim SanitizedSheetName As String = ListOfSheetNames(SheetName)

                            Globals.ThisAddIn.Application.ActiveSheet.Name = SanitizedSheetName
                        Catch

                        End Try

                        Try

                            Delimiters()
                        Catch ex As Exception

                        End Try
                        Dim i As Integer

                        For i = 0 To Dgv_Display.Columns.Count - 1
                            ' Row 1 receives the grid's header texts, so data is pasted from row
                            ' 2.
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
                        Next

                        Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                        Dim misValue As Object = System.Reflection.Missing.Value
                        With xlWorkSheet
                            .Range("A1", misValue).EntireRow.Font.Bold = True

                            Const gridViewCopyRange As String = "A2"
                            ' The grid goes to Excel as Unicode tab-separated clipboard text
                            ' without headers; the target range comes from ConvertToLetter, e.g. 7
                            ' columns and 10 rows give A2:G11.
                            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                            Dgv_Display.SelectAll()
                            Dim guidataAsString As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                            Clipboard.SetText(guidataAsString, TextDataFormat.UnicodeText)

                            .Range(gridViewCopyRange & ":" & ConvertToLetter(Dgv_Display.ColumnCount) & CStr(Dgv_Display.RowCount + 1), misValue).Select()
                            .Paste()

                            ' The clipboard is emptied once the paste is done.
                            Clipboard.Clear()
                        End With
                        releaseObject1(xlWorkSheet)

                        'Header Formatting
                        With Globals.ThisAddIn.Application.ActiveSheet
                            .Tab.ColorIndex = 33
                            .columns.autofit()


                            .UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                            .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                            .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                            .Rows(2).Select()
                            ' Selecting row 2 before setting FreezePanes keeps the header row
                            ' fixed while scrolling.
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                            .cells(1, 1).select

                            .Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                            .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                            .cells(1, 1).EntireRow.font.bold = True
                            .columns.autofit()


                            ' After autofit, each used column wider than 80 is narrowed to 80.
                            For col = 0 To .UsedRange.columns.count - 1
                                .cells(1, col + 1).entirecolumn.select
                                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                                End If
                                .cells(1, col + 1).select
                            Next
                            Try

                            Catch ex As Exception

                            End Try

                            Try

                                ' Columns are deleted right to left (E, then D, then C) so each
                                ' letter still names an original grid column: credit, debit and
                                ' the never-filled column 2. Afterwards A holds the name, B the
                                ' opening balance, C and D the two closing-balance columns.
                                .Columns("E:E").EntireColumn.Delete

                            Catch ex As Exception

                            End Try
                            Try

                                .Columns("D:D").EntireColumn.Delete

                            Catch ex As Exception

                            End Try
                            Try

                                .Columns("C:C").EntireColumn.Delete

                            Catch ex As Exception

                            End Try


                            Try

                                ' Removes each row whose opening balance is blank, which covers
                                ' rows blanked for having movement and the Profit & Loss row, and
                                ' also a ledger without movement whose opening balance was empty.
                                ' SpecialCells raises an error when no blanks exist, which the
                                ' catch absorbs.
                                .Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete

                            Catch ex As Exception

                            End Try
                            Try
                                ' With the opening balance column gone, A is the name and B and C
                                ' are the closing balance split by sign.
                                .Columns("B:B").EntireColumn.Delete
                            Catch ex As Exception

                            End Try
                            Try

                                ' Drops the first row under the headers only when it holds no
                                ' account name.
                                If .Cells(2, 1).Value Is Nothing Then
                                    .Rows(2 & ":" & 2).EntireRow.Delete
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

                                ' The two remaining amount columns get Excel's built-in Comma
                                ' style.
                                .Columns("B:B").EntireColumn.Select
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                            Catch ex As Exception

                            End Try


                            Try

                                .Columns("C:C").EntireColumn.Select
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                            Catch ex As Exception

                            End Try

                            Try

                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.AutoFilter

                            Catch ex As Exception

                            End Try
                            ' Rename Cols/Sheet & Format Cols
                            Try

                                HormoniseColName()
                                HormoniseWorksheetName()

                            Catch ex As Exception

                            End Try
                            'If the query is a total one, then range column has nothing, Hence delete all the values
                            Try

                                ' An empty row 2 across A to E is treated as an empty result: the
                                ' whole sheet is cleared and only "No Records Found" is left in
                                ' A1.
                                If .Cells(2, 1).Value() = Nothing _
                    And .Cells(2, 2).Value() = Nothing _
                    And .Cells(2, 3).Value() = Nothing _
                     And .Cells(2, 4).Value() = Nothing _
                     And .Cells(2, 5).Value() = Nothing Then

                                    .Range("A1:XFD1048576").select
                                    Globals.ThisAddIn.Application.Selection.ClearContents()
                                    .cells(1, 1).Value = "No Records Found"
                                    .Columns.Autofit()
                                End If

                            Catch ex As Exception

                            End Try
                            .cells(1, 1).select
                            Try
                                ' Selecting B2:G2 and widening to entire columns right-aligns
                                ' columns B to G.
                                .Range("B2:G2").Select
                                Globals.ThisAddIn.Application.Selection.entirecolumn.select

                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                                .cells(1, 1).select

                            Catch ex As Exception

                            End Try

                        End With
                    Catch ex As Exception
                        ' An error while building the sheet stops the progress bar, restores
                        ' screen updating and shows the message; the sheet may be left partly
                        ' formatted.
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("A/cs with no transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If
                EndProgressBar()
            Catch ex As Exception
                ' Errors from parsing the reply or filling the grid end up here; screen updating
                ' is restored and the progress bar is stopped after this block.
                MessageBox.Show("A/cs with no transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try

            EndProgressBar()

        End If

    End Sub

End Class
