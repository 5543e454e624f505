' Fetches an overdue receivables report as XML from an external accounting service and lists one
' row per bill in the grid DGV_OverdueReceiable. It then copies that grid into a new worksheet of
' the active Excel workbook and formats the sheet. One method does all of this in order: it builds
' RequestXML, keeps a copy in gReSecFld, calls Response_TallyRequest, parses the reply into seven
' parallel ArrayLists, writes them into the grid by index, logs the run unless it is a rerun, and
' pastes the grid through the clipboard. State is shared through form or module fields such as
' RequestXML, GFName and the activity-log variables. Results with no data end in a "No Records
' Found" sheet, or in a deleted sheet and a message box.
Imports System.Xml

Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Errors in the request stage are reported as a connection error. Parse errors are rethrown,
    ''' and with any other error that escapes they reach the outermost Catch, which ends the
    ''' progress bar, shows the message and turns screen updating back on.
    ''' </summary>
    Public Sub Overdue_Receiables()
        ' Rows are added by hand further down, so clearing them here stops a second run from
        ' appending to the first run's rows.
        DGV_OverdueReceiable.Rows.Clear()
        DGV_OverdueReceiable.DataSource = Nothing
        ' Screen updating is switched back on in the error handlers and in the path where the
        ' sheet is deleted.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim Response As String = Nothing

            ' If neither radio button is checked, RequestXML stays Nothing and that is what gets
            ' stored and sent.
            RequestXML = Nothing

            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The request asks for the "Overdue Receivables" report as XML with ISMODIFY
                    ' set to Yes, adding SVFROMDATE, SVTODATE and ShowOpBillAmt. Chr(34) puts
                    ' double quotes around each value. The period runs from "01-Apr-" plus
                    ' gReMinVal to "31-Mar-" plus gReMaxVal, so both fields are expected to hold
                    ' year text.
                    RequestXML = "<ENVELOPE>" & _
                            "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Receivables</ID></HEADER>" & _
                            "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Overdue Receivables" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
              "<ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & gReMinVal + Chr(34) & "</ADD>" & _
    "<ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & gReMaxVal + Chr(34) & "</ADD>" & _
    "<ADD> SET: ShowOpBillAmt :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" & _
    "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' The custom option builds exactly the same request text as the gateway
                    ' option, so the choice of radio button changes nothing in what is sent.
                    RequestXML = "<ENVELOPE>" & _
                     "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Receivables</ID></HEADER>" & _
                     "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Overdue Receivables" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                      "<ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & gReMinVal + Chr(34) & "</ADD>" & _
             "<ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & gReMaxVal + Chr(34) & "</ADD>" & _
             "<ADD> SET: ShowOpBillAmt :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" & _
             "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


                End If


                ' The request text kept in gReSecFld is later copied into ALgReSecFld for the
                ' activity log.
                gReSecFld = RequestXML
                Response = Nothing
                ' An exception from this call is caught by the handler below, which reports a
                ' connection error and returns before any parsing.
                Response = Response_TallyRequest()
                Try
                    ' Every "?" is removed from the reply before it is parsed. If Response is
                    ' Nothing, Replace throws, the error is swallowed, and the Nothing check below
                    ' ends the run.
                    Response = Response.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    ' HttpReplace runs here and again after the request block, and each call
                    ' swallows its own errors.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In VB a string compared with Nothing also matches "", so an empty reply ends here as
            ' well.
            If Response = Nothing Then

                EndProgressBar()
                MessageBox.Show("Overdue Receivables: No response received", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If

            Try
                Dim doc As XmlDocument = New XmlDocument()
                Try
                    ' If the reply does not parse from memory, it is reloaded from test_Db.XML
                    ' under pfFolderPath. That path must hold loadable XML after GetNewXMLFile;
                    ' otherwise the outer Catch ends the progress bar and passes the error on to
                    ' be reported.
                    doc.Load(New IO.StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim Main_Node As XmlNodeList
                ' "/ENVELOPE" is an absolute path, so it matches at most the root element. If the
                ' root has another name, the loop never runs and the grid stays empty.
                Main_Node = doc.DocumentElement.SelectNodes("/ENVELOPE")
                ' The seven lists run in parallel: index i in each list is taken to describe the
                ' same bill. This holds only if the reply lists BILLFIXED, BILLOP, BILLCL, BILLDUE
                ' and BILLOVERDUE in equal numbers and in the same order.
                Dim BillDate As String = Nothing
                Dim itcBillDate As New ArrayList

                Dim BillRef As String = Nothing
                Dim itcBillRef As New ArrayList

                Dim BillParty As String = Nothing
                Dim itcBillParty As New ArrayList

                Dim BillOP As String = Nothing
                Dim itcBillOP As New ArrayList

                Dim BillCL As String = Nothing
                Dim itcBillCL As New ArrayList

                Dim BillDue As String = Nothing
                Dim itcBillDue As New ArrayList

                Dim BillOverdue As String = Nothing
                Dim itcBillOverdue As New ArrayList

                For Each nde As XmlNode In Main_Node
                    ' BILLDATE, BILLREF and BILLPARTY sit under BILLFIXED, while BILLOP, BILLCL,
                    ' BILLDUE and BILLOVERDUE are direct children of ENVELOPE.
                    Dim Billfixed As XmlNodeList = nde.SelectNodes("BILLFIXED/BILLDATE")
                    For Each Node As XmlNode In Billfixed
                        Try
                            BillDate = Node.InnerText
                            itcBillDate.Add(BillDate)

                        Catch ex As Exception
                        End Try

                    Next

                    Dim billref_BILLFIXED As XmlNodeList = nde.SelectNodes("BILLFIXED/BILLREF")
                    For Each Node As XmlNode In billref_BILLFIXED
                        Try
                            BillRef = Node.InnerText
                            itcBillRef.Add(BillRef)

                        Catch ex As Exception
                        End Try

                    Next
                    Dim billparty_BILLFIXED As XmlNodeList = nde.SelectNodes("BILLFIXED/BILLPARTY")
                    For Each Node As XmlNode In billparty_BILLFIXED
                        Try
                            BillParty = Node.InnerText
                            itcBillParty.Add(BillParty)

                        Catch ex As Exception
                        End Try

                    Next
                    Dim billop_List As XmlNodeList = nde.SelectNodes("BILLOP")
                    For Each Node As XmlNode In billop_List
                        Try
                            BillOP = Node.InnerText
                            itcBillOP.Add(BillOP)

                        Catch ex As Exception
                        End Try

                    Next
                    Dim billcl_List As XmlNodeList = nde.SelectNodes("BILLCL")
                    For Each Node As XmlNode In billcl_List
                        Try
                            BillCL = Node.InnerText
                            ' Every "-" is stripped from the closing value, so "-1500.00" becomes
                            ' "1500.00" and a negative closing amount shows as positive.
                            BillCL = (BillCL).Replace("-", "")
                            itcBillCL.Add(BillCL)

                        Catch ex As Exception
                        End Try

                    Next
                    Dim billdue_List As XmlNodeList = nde.SelectNodes("BILLDUE")
                    For Each Node As XmlNode In billdue_List
                        Try
                            BillDue = Node.InnerText
                            itcBillDue.Add(BillDue)

                        Catch ex As Exception
                        End Try

                    Next
                    Dim billoverdue_List As XmlNodeList = nde.SelectNodes("BILLOVERDUE")
                    For Each Node As XmlNode In billoverdue_List
                        Try
                            BillOverdue = Node.InnerText
                            itcBillOverdue.Add(BillOverdue)

                        Catch ex As Exception
                        End Try

                    Next
                    ' The number of rows comes from the count of BILLDATE nodes alone. Extra
                    ' entries in the other lists are dropped, and a missing entry makes Item(i)
                    ' throw inside its own Try, which leaves only that cell blank.
                    For i = 0 To Billfixed.Count - 1
                        DGV_OverdueReceiable.Rows.Add()
                        Try
                            ' RowCount - 1 addresses the row just added. Columns 0 to 6 take date,
                            ' reference, party, opening, closing, due and overdue, in that order.
                            DGV_OverdueReceiable.Rows(DGV_OverdueReceiable.RowCount - 1).Cells(0).Value = itcBillDate.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverdueReceiable.Rows(DGV_OverdueReceiable.RowCount - 1).Cells(1).Value = itcBillRef.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverdueReceiable.Rows(DGV_OverdueReceiable.RowCount - 1).Cells(2).Value = itcBillParty.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverdueReceiable.Rows(DGV_OverdueReceiable.RowCount - 1).Cells(3).Value = itcBillOP.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverdueReceiable.Rows(DGV_OverdueReceiable.RowCount - 1).Cells(4).Value = itcBillCL.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverdueReceiable.Rows(DGV_OverdueReceiable.RowCount - 1).Cells(5).Value = itcBillDue.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverdueReceiable.Rows(DGV_OverdueReceiable.RowCount - 1).Cells(6).Value = itcBillOverdue.Item(i)
                        Catch ex As Exception
                        End Try

                    Next

                Next
            Catch ex As Exception
                EndProgressBar()
                ' The parse error is rethrown after the progress bar ends, so the outermost
                ' handler shows it with the "Overdue Receivables: " prefix.
                Throw
            End Try
            ' GFName is the function name for the log and the key given to ListOfSheetNames.
            GFName = "LL_Overdue_Receivables"

            Try

                ' When the rerun status is "Yes", logging is skipped entirely.
                If TCAAT_Rerun_Status = "Yes" Then

                Else

                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try

                    ' gReFirstFld is not set in this method, so the log gets whatever value an
                    ' earlier step left in it.
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try
                        ' Each workbook property is read in its own Try. If there is no active
                        ' workbook, the previous value stays and logging still goes ahead.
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
                    ' This is called only after every activity-log field above has been assigned.
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try

            ' An empty grid gets a new sheet after the active one, named "Vch_" plus the value
            ' ListOfSheetNames returns for GFName, with a bold "No Records Found" in A1. It
            ' returns at once, so none of the later checks run. If naming fails, the empty Catch
            ' lets control fall through to the later checks instead.
            If DGV_OverdueReceiable.RowCount = 0 Then

                Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim X1 As String = GFName
                Dim Vch_Nos As String

                Try
                    Vch_Nos = ListOfSheetNames(X1)
                    Globals.ThisAddIn.Application.ActiveSheet.name = ("Vch_" & Vch_Nos)

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    Exit Sub
                Catch
                End Try
            Else

                Dim ws As Object
                Try
                    ' If adding after the active sheet fails, Worksheets.Add() with no arguments
                    ' inserts the sheet before the active sheet.
                    ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try
                Dim X1 As String

                X1 = GFName
                Dim Vch_Nos As String

                Try
                    Vch_Nos = ListOfSheetNames(X1)
                    ' Excel rejects names that are duplicated or longer than 31 characters. In
                    ' that case the empty Catch keeps Excel's default sheet name.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & Vch_Nos
                Catch
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim Column As Integer
                For Column = 0 To DGV_OverdueReceiable.Columns.Count - 1
                    ' Row 1 gets each grid column's header text. Excel cells are 1-based, hence
                    ' Column + 1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Column + 1) = DGV_OverdueReceiable.Columns.Item(Column).HeaderText.ToString()
                Next

                Dim wksht As Object
                Dim missingValue As Object
                wksht = Globals.ThisAddIn.Application.ActiveSheet
                missingValue = System.Reflection.Missing.Value
                With wksht
                    .Range("A1", missingValue).EntireRow.Font.Bold = True
                    ' The data goes through the clipboard as tab-separated Unicode text, without
                    ' headers, because row 1 already holds them. This replaces whatever the user
                    ' had on the clipboard, and the clipboard is cleared after the paste.
                    DGV_OverdueReceiable.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_OverdueReceiable.SelectAll()
                    Dim dataformatstring As String = TryCast(DGV_OverdueReceiable.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataformatstring, TextDataFormat.UnicodeText)

                    ' The target range ends at ConvertToLetter(ColumnCount) and row RowCount + 1,
                    ' because the data starts in row 2. For example, 7 columns and 10 rows give
                    ' A2:G11 if ConvertToLetter maps 7 to G.
                    .Range("A2:" & ConvertToLetter(DGV_OverdueReceiable.ColumnCount) & DGV_OverdueReceiable.RowCount + 1, missingValue).Select()

                    .Paste()
                    Clipboard.Clear()
                End With
                ' Later steps reach the sheet through ActiveSheet again rather than through wksht.
                releaseObject1(wksht)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected first so FreezePanes keeps the header row fixed above it.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Dim ColumnWidth As Object
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap. For
                ' example, a party column autofit to 95 becomes 80 with wrapped text.
                For ColumnWidth = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnWidth + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnWidth + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnWidth + 1).select
                Next
            End If

            Try
                ' Whole columns are aligned: A to the right, B:C to the left and D:G to the right.
                ' This includes row 1, which is centered again further down.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try

                    ' If cells A2 to E2 are all empty after the paste, the sheet is cleared and
                    ' marked "No Records Found". In VB an empty cell value compared with Nothing
                    ' gives True, and And reads all five cells.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            ' With alerts off, the sheet Delete below runs without Excel's confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                ' VariantType.Empty has the value 0, and an empty cell compares equal to 0 under
                ' late binding. So only a sheet with a blank A1 is deleted and reported as having
                ' no records.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                    EndProgressBar()
                    MessageBox.Show("Overdue Receivables: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            Try
                ' A blank A2 also compares equal to 0 here. So empty A2, C2 and D2 clear the sheet
                ' down to a "No Records Found" marker, and the sheet is kept.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0 And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing Then

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' This re-centers the header row after the whole-column alignments above.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            EndProgressBar()

            Try

                ' Columns D and E, the opening and closing amounts in grid order, get Excel's
                ' built-in "Comma" style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
        Catch ex As Exception
            ' The progress bar is ended both before and after the message box is shown.
            EndProgressBar()
            MessageBox.Show("Overdue Receivables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try

    End Sub

End Class
