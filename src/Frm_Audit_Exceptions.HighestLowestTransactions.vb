' Requests the TopHighLowTransactions export report for an April-to-March year range, loads the
' XML reply into DGV_HighLowTranscations, and then writes that grid to a new Excel worksheet.
' HighestLowestTransactions puts the request text in shared GlobalVariable1 fields, calls
' Response_TallyRequest, and reads the reply into a DataSet whose first five tables become the
' grid's five columns. The grid is then pasted into the sheet through the clipboard and formatted.
' GFName is shared state: ListOfSheetNames uses it to pick the sheet name. Many single steps sit
' in their own empty Try blocks, so a failure there skips only that step.
Imports System.ComponentModel
Imports System.Math
Imports System.IO
Imports System.Xml
Imports System.Linq
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Data.SqlClient
Imports WINCER_Tab.CustomTabControl
Imports System.Runtime.InteropServices
Imports WINCER_GRD
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Tools.Excel
Imports System.Data
Imports WINCER_PF


Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Sub HighestLowestTransactions()

        ' Redraw is suspended during the many sheet operations below. The error paths turn it back
        ' on before showing their message.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            Dim TxtResponse As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            ' The grid is filled row by row with Rows.Add further down. That call is only allowed
            ' on an unbound grid, so DataSource is also cleared here.
            DGV_HighLowTranscations.Rows.Clear()
            DGV_HighLowTranscations.DataSource = Nothing

            Try

                If Rb_TallyGateway.Checked = True Then
                    ' The period runs from 01-Apr of gReMinVal to 31-Mar of gReMaxVal. For
                    ' example, 2022 and 2023 give 01-Apr-2022 to 31-Mar-2023. If neither option
                    ' button is checked, RequestXML stays Nothing.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA TopHighLowTransactions</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA TopHighLowTransactions"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & GlobalVariable1.gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & GlobalVariable1.gReMaxVal & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA TopHighLowTransactions</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA TopHighLowTransactions"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & GlobalVariable1.gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & GlobalVariable1.gReMaxVal & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                ' Response_TallyRequest takes no arguments, so the request reaches it only through
                ' these shared GlobalVariable1 fields.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML

                TxtResponse = Nothing
                TxtResponse = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Strips every "?" from the reply before parsing. If the reply is Nothing,
                    ' Replace throws and the empty Catch keeps it as Nothing, so the check below
                    ' catches that case.
                    TxtResponse = TxtResponse.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    ' HttpReplace sits in its own Try, so a failure there is not reported as a
                    ' connection error.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                ' Only a failure in building or sending the request reaches this handler. It
                ' reports the error and leaves before any worksheet is created.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB, comparing a String to Nothing with = treats Nothing as an empty string. So
            ' this check also stops on an empty reply.
            If TxtResponse = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try

                Dim doc As XmlDocument = New XmlDocument()

                Try
                    doc.Load(New StringReader(TxtResponse))
                Catch ex As Exception
                    ' If the reply text is not well-formed XML, GetNewXMLFile is given the reply,
                    ' and the document is loaded instead from the fixed test_Db.XML path under
                    ' pfFolderPath.
                    GetNewXMLFile(TxtResponse)
                    doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim result As DataSet = New DataSet()
                ' ReadXml infers the tables from the XML element structure. Each repeated element
                ' type becomes its own DataTable, and that is why the columns below come from
                ' separate tables.
                result.ReadXml(New XmlNodeReader(doc))

                Dim objDatatable As System.Data.DataTable = New System.Data.DataTable
                ' If the reply produced no tables, this line throws. The outer empty Catch then
                ' leaves the grid empty, and the "no records" sheet is built.
                objDatatable = result.Tables(0)

                ' Row k of table 0 gives column 0, and row k of tables 1 to 4 gives columns 1 to
                ' 4. The row count comes from table 0 alone. For example, if table 0 has 5 rows
                ' and table 2 has 3, rows 4 and 5 throw for column 2. Their own Catch leaves only
                ' that cell blank.
                For k As Integer = 0 To objDatatable.Rows.Count - 1

                    GlobalVariable1.GFName = "HighestLowestTrans"

                    DGV_HighLowTranscations.Rows.Add()

                    Try
                        DGV_HighLowTranscations.Rows(DGV_HighLowTranscations.RowCount - 1).Cells(0).Value = result.Tables(0).Rows(k).Item(0)
                    Catch ex As Exception

                    End Try

                    Try
                        DGV_HighLowTranscations.Rows(DGV_HighLowTranscations.RowCount - 1).Cells(1).Value = result.Tables(1).Rows(k).Item(0)
                    Catch ex As Exception

                    End Try

                    Try
                        DGV_HighLowTranscations.Rows(DGV_HighLowTranscations.RowCount - 1).Cells(2).Value = result.Tables(2).Rows(k).Item(0)
                    Catch ex As Exception

                    End Try

                    Try
                        DGV_HighLowTranscations.Rows(DGV_HighLowTranscations.RowCount - 1).Cells(3).Value = result.Tables(3).Rows(k).Item(0)
                    Catch ex As Exception

                    End Try

                    Try
                        DGV_HighLowTranscations.Rows(DGV_HighLowTranscations.RowCount - 1).Cells(4).Value = result.Tables(4).Rows(k).Item(0)
                    Catch ex As Exception

                    End Try

                Next

            Catch ex As Exception

            End Try

            ' This overwrites the per-row value set above, because ListOfSheetNames needs this key
            ' to name the sheet.
            GlobalVariable1.GFName = "LL_HighLowestValTrans"
            If DGV_HighLowTranscations.RowCount = 0 Then

                ' The second argument of Worksheets.Add is After, so the new sheet goes right
                ' after the current active sheet and becomes active itself.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Rwise_Exception_HighLowestvalue = GlobalVariable1.GFName
                Try
                    Dim c As String = GlobalVariable1.ListOfSheetNames(Rwise_Exception_HighLowestvalue)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & c
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' The early exit happens only if the rename and the message succeed. If
                    ' ListOfSheetNames or the rename throws, execution falls through to the shared
                    ' formatting steps below.
                    Exit Sub
                Catch
                End Try

            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim CustomersDuplicate_List = GlobalVariable1.GFName
                Try
                    ' If the lookup or the rename fails, the new sheet keeps the name Excel gave
                    ' it.
                    Dim DSN As String = GlobalVariable1.ListOfSheetNames(CustomersDuplicate_List)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & DSN
                Catch

                End Try


                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                For col As Integer = 0 To DGV_HighLowTranscations.Columns.Count - 1
                    ' Grid columns are 0-based and Excel cells are 1-based, so grid column 0 goes
                    ' to cell (1,1).
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_HighLowTranscations.Columns(col).HeaderText.ToString
                Next

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").EntireRow.Font.Bold = True
                End With

                ' Headers are already in row 1, so only the data is copied. As Unicode text it
                ' pastes as tab-separated cells.
                DGV_HighLowTranscations.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_HighLowTranscations.SelectAll()

                Dim s As String
                Dim dataObj As DataObject = DGV_HighLowTranscations.GetClipboardContent()
                s = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)

                With Globals.ThisAddIn.Application.ActiveSheet
                    ' The paste range starts at A2 and ends at row RowCount + 1. For example, 10
                    ' grid rows fill rows 2 to 11. The last column comes from
                    ' ConvertToLetter(ColumnCount).
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_HighLowTranscations.ColumnCount) & DGV_HighLowTranscations.RowCount + 1).Select()
                    .Paste()
                End With

                Clipboard.Clear()

                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                    .Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    .EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .EntireRow.font.bold = True
                End With

                ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
                ' long values grow in height instead of width.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1 + i).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1 + i).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1 + i).select
                Next

            End If

            ' Column A is left-aligned and columns B to E are right-aligned. These are the five
            ' pasted columns.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' Only columns B to D get the Comma number style; column E does not.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter for the table around A1, which has the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Try
                ' Both calls share one Try, so if HormoniseColName throws, HormoniseWorksheetName
                ' is skipped.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' Covers a grid that had rows but whose cells all stayed blank because every table
                ' lookup failed. If the first five cells of row 2 are empty, the whole sheet
                ' (A1:XFD1048576 is every cell) is cleared and the same message as the empty case
                ' is written. And, unlike AndAlso, reads all five cells.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            ' On normal completion, both alerts and screen updating are left off. Only the failure
            ' handlers in this method turn screen updating back on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' Any error not caught by an inner block ends here. It closes the progress bar,
            ' reports the error and restores screen updating.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Hightest & Lowest Value Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()

        End Try

    End Sub

End Class
