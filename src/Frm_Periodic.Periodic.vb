' Asks Tally for an XML export of the periodic register, strips encoded line breaks and quotes
' from the reply, and builds one row of Dgv_Display for each account name that has matching
' current-year, previous-year and variance nodes. The grid is then copied through the clipboard
' onto a new worksheet in the active workbook, which is formatted and trimmed. Unless the run is a
' rerun, an activity-log entry is recorded. GlobalVariable1 carries state between the steps:
' RequestXML and gReSecFld hold the request, GFName selects the sheet name and log function, and
' test_Db.XML holds the fallback copy of the reply until it is deleted at the end.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Xml
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Convert
Imports System.Text.RegularExpressions


Partial Public Class Frm_Periodic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result is side effects only: a new worksheet, a log entry and the form closing. Errors
    ''' reach the user as message boxes from the two outer Catch blocks.
    ''' </summary>
    Sub Periodic()
        With Globals.ThisAddIn.Application

            ' Screen updating stays off while rows are pasted and formatted cell by cell.
            .ScreenUpdating = False

        End With

        Try
            ' Both are cleared first so a request or reply left from an earlier run cannot be
            ' reused if the call below fails.
            Dim TallyRespon As String = Nothing : GlobalVariable1.RequestXML = Nothing
            Try
                ' Requests an export of the report with ID "TNetSA PeriodicRegister" in XML
                ' format, with EXPLODEFLAG set to Yes.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA PeriodicRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></DESC></BODY></ENVELOPE>"
                ' gReSecFld keeps the request text; later it is copied into ALgReSecFld for the
                ' activity log.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                ' Any exception from the call goes to the Catch below, which shows a connection
                ' error and leaves the method.
                TallyRespon = Nothing : TallyRespon = GlobalVariable1.Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws and the empty Catch ignores it, so
                    ' the Nothing reaches the check further down.
                    TallyRespon = TallyRespon.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' HttpReplace is called here and again after this block; failures of either
                    ' call are ignored.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Nothing has been added to the grid or workbook at this point, so leaving here
                ' changes no sheet.
                Windows.Forms.MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic a string compared with Nothing also matches "", so an empty reply
            ' ends the method here too, with no message.
            If TallyRespon = Nothing Then
                Exit Sub
            End If

            Try
                Dim input As String = TallyRespon
                ' "&#13;&#10;" comes first so a CR LF pair is removed as one match. Encoded quotes
                ' are dropped rather than decoded, e.g. "A&#13;&#10;B&quot;" becomes "AB".
                Dim pat As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                ' Instantiate the regular expression object.
                Dim r As New Regex(pat, RegexOptions.Compiled)
                ' If the regex step fails, TallyRespon keeps the unstripped reply.
                Dim result As String = r.Replace(input, "")
                TallyRespon = result
            Catch ex As Exception

            End Try

            Try
                Dim xDoc As New XmlDocument
                Try
                    xDoc.Load(New System.IO.StringReader(TallyRespon))
                Catch ex As Exception
                    ' If the reply is not well-formed XML, GetNewXMLFile writes it to test_Db.XML
                    ' and that file is loaded instead. If this load also fails, the error is
                    ' passed on to the last Catch, which reports it.
                    GetNewXMLFile(TallyRespon)
                    ' This is the same path that is deleted near the end of the method.
                    xDoc.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path matches only a root element named ENVELOPE. Any other root
                ' gives an empty list, no rows, and the "No Records Found" sheet.
                Dim xNodeRow As XmlNodeList = xDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim formName As String = ""
                Dim TNETSADispName As String = ""


                ' A document has one root, so this loop runs at most once.
                For Each xNodeEmp As System.Xml.XmlNode In xNodeRow
                    Dim m As Integer = 0
                    ' The current-year, previous-year and variance nodes are siblings of the
                    ' account-name node. The lists below take only the one that follows each
                    ' account name before the next account name, so each account gets its own.
                    Dim TNETSADispNAmeNodes As XmlNodeList = xNodeEmp.SelectNodes("TNETSAACCNAME")
                    For Each dispName As System.Xml.XmlNode In TNETSADispNAmeNodes
                        TNETSADispName = ""
                        Try
                            ' A missing display-name child leaves the name as "", and the
                            ' account's row is still written with a blank first cell.
                            TNETSADispName = dispName.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception

                        End Try

                        ' q and m restart for every account name, as the existing note below
                        ' requires.
                        Dim q As Integer = 0
                        m = 0
                        ' Example: with siblings ACCNAME A, CURRYRBAL, PREVYRBAL, VARIANCE,
                        ' ACCNAME B, ACCNAME C, account B finds ACCNAME C first. The last
                        ' predicate then rejects it, so B gets an empty list and no row. Account A
                        ' gets each TNETSATBCURRYRCLBAL child of its CURRYRBAL node, and each
                        ' child is one pass of this loop.
                        Dim nodes As XmlNodeList = dispName.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBCURRYRBAL][1][self::TNETSATBCURRYRBAL]/TNETSATBCURRYRCLBAL")
                        For Each node As XmlNode In nodes
                            ' The current-year values start as Nothing, not "". That is why the
                            ' debit is wrapped in If(…, "") before Replace when the row is
                            ' written.
                            Dim CurrBALDRBAL As String = Nothing
                            Dim CurrBALCRBAL As String = Nothing

                            Try
                                CurrBALDRBAL = node.SelectSingleNode("TNETSATBCURRYRCLDRBAL").InnerText
                            Catch ex As Exception

                            End Try

                            Try
                                CurrBALCRBAL = node.SelectSingleNode("TNETSATBCURRYRCLCRBAL").InnerText
                            Catch ex As Exception

                            End Try

                            Dim PrevBALDRBAL As String = ""
                            Dim PrevBALCRBAL As String = ""
                            ' This query depends only on dispName, so each current-year pass gets
                            ' the same previous-year list.
                            Dim NodesPrevBAL As XmlNodeList = dispName.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBPREVYRBAL][1][self::TNETSATBPREVYRBAL]/TNETSATBPREVYRCLBAL")
                            For Each NodePrevBAL As XmlNode In NodesPrevBAL
                                ' Both values are reset on each pass, so a missing child gives an
                                ' empty cell instead of the value from the previous node.
                                PrevBALDRBAL = ""
                                PrevBALCRBAL = ""
                                Try
                                    PrevBALDRBAL = NodePrevBAL.SelectSingleNode("TNETSATBPREVYRCLDRBAL").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    PrevBALCRBAL = NodePrevBAL.SelectSingleNode("TNETSATBPREVYRCLCRBAL").InnerText
                                Catch ex As Exception

                                End Try

                                ' Unlike the two queries above, this one returns the variance node
                                ' itself, and its three children are read below.
                                Dim nodesVarianceAmount As XmlNodeList = dispName.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBVARIANCE][1][self::TNETSATBVARIANCE]")
                                For Each nodeVarianceAmount As XmlNode In nodesVarianceAmount
                                    ' A row is written only when the previous-year counter m
                                    ' equals the variance counter q. m counts previous-year nodes
                                    ' and q variance nodes, both restarting for each account
                                    ' name. Moving where either counter is reset or incremented
                                    ' changes which combinations become rows. With one current,
                                    ' one previous and one variance node per account, m = q = 0
                                    ' gives each account exactly one row.
                                    If m = q Then


                                        ' Each variance field defaults to "", so a missing child
                                        ' becomes an empty cell rather than stopping the row.
                                        Dim GVARIANCEAMT As String = ""
                                        Dim TNETSATBVARIANCEPERCANTAGE As String = ""
                                        Dim TNETSATBVARIANCEPERC As String = ""

                                        Try
                                            GVARIANCEAMT = nodeVarianceAmount.SelectSingleNode("TNETSATBVARIANCEAMT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            TNETSATBVARIANCEPERCANTAGE = nodeVarianceAmount.SelectSingleNode("TNETSATBVARIANCEPERCANTAGE").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            TNETSATBVARIANCEPERC = nodeVarianceAmount.SelectSingleNode("TNETSATBVARIANCEPERC").InnerText
                                        Catch ex As Exception

                                        End Try

                                        ' GFName must be set before ListOfSheetNames and the
                                        ' activity log read it. It is set again after the loop so
                                        ' it also has a value when no row was written.
                                        GlobalVariable1.GFName = "PeriodicPayments"

                                        Try
                                            ' Cells 0 to 7 are filled in grid column order. If the
                                            ' grid has fewer than eight columns, the Catch leaves
                                            ' the row only partly filled.
                                            Dgv_Display.Rows.Add()


                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = TNETSADispName
                                            ' Only the current-year debit loses its minus sign,
                                            ' e.g. "-1,250.00" becomes "1,250.00". If that node
                                            ' was missing the cell is left empty and the other
                                            ' amounts are still written.
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = If(CurrBALDRBAL, "").Replace("-", "")
                                            ' A missing current-year credit stays Nothing and
                                            ' shows as an empty cell.
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = CurrBALCRBAL
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = PrevBALDRBAL
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = PrevBALCRBAL
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = GVARIANCEAMT
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = TNETSATBVARIANCEPERCANTAGE
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = TNETSATBVARIANCEPERC
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    ' q advances after every variance node, whether or not a row
                                    ' was written, so only the variance node whose position
                                    ' matches m is used.
                                    q = q + 1
                                Next
                                ' m advances once per previous-year node, after all of that node's
                                ' variance nodes have been tried.
                                m = m + 1
                            Next
                        Next
                    Next
                Next

            Catch ex As Exception


                ' The progress bar is ended and the exception is rethrown to the outer Catch,
                ' which shows it under the "Periodic Payments & Receipts" title.
                GlobalVariable1.EndProgressBar()
                Throw
            End Try


            GlobalVariable1.GFName = "PeriodicPayments"

            Try
                ' When the rerun flag is "Yes", the company lookup and the activity-log entry are
                ' both skipped.
                If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then

                Else

                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception

                    End Try

                    '####### Activity Log Entry
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                    ' The request fields are copied into the ALgRe* fields that the log entry
                    ' reads.
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld

                    Try
                        ' Each workbook detail has its own Try, so if one read fails, that field
                        ' keeps its earlier value and the others are still filled.
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try

                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                    Catch ex As Exception

                    End Try

                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try
                    ''#### IL AddTo Table
                    GlobalVariable1.TCAAT_AddTo_Table(1)

                End If
            Catch ex As Exception

            End Try

            ' Worksheets.Add with only the After argument inserts a sheet after the active one,
            ' and the new sheet becomes active. The renaming and writing below therefore apply to
            ' it.
            If Dgv_Display.RowCount = 0 Then
                Dim WshtStockingorders As Object
                WshtStockingorders = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim Fgetname As String = GlobalVariable1.GFName
                Try
                    ' If the rename throws, for example because a sheet already has that name, the
                    ' Catch skips the "No Records Found" text. Control then falls through to the
                    ' formatting steps below.
                    Dim GetName As String = GlobalVariable1.ListOfSheetNames(Fgetname) : Globals.ThisAddIn.Application.ActiveSheet.Name = GetName
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    ' Leaving here skips the column deletions, the removal of test_Db.XML and
                    ' Me.Close further down.
                    Exit Sub
                Catch

                End Try

            Else

                Dim WshtStockingorders As Object
                WshtStockingorders = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Fgetname As String = GlobalVariable1.GFName
                Try
                    ' A failed rename leaves the new sheet with the name Excel gave it, and the
                    ' export continues.
                    Dim GetName As String = GlobalVariable1.ListOfSheetNames(Fgetname) : Globals.ThisAddIn.Application.ActiveSheet.name = GetName
                Catch

                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 gets the grid's column headers in grid order, so the pasted data below
                ' lines up with them.
                For i As Integer = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()
                Next

                Dim xlSheet As Object : xlSheet = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value

                Dim xlP As Object
                xlP = xlSheet

                xlP.Range("A1", misValue).EntireRow.Font.Bold = True
                ' Headers are left out of the copy because row 1 already holds them.
                Me.Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                Me.Dgv_Display.SelectAll()

                ' SelectAll makes GetClipboardContent cover every cell. Its Unicode text form is
                ' tab-separated, so one paste spreads the values across cells.
                Dim copiedText As String = TryCast(Me.Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(copiedText, TextDataFormat.UnicodeText)

                ' The target covers RowCount rows under the header and ColumnCount columns.
                ' Example: 3 rows of 8 columns gives A2 through the letter ConvertToLetter returns
                ' for 8, in row 4.
                xlP.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), misValue).Select()
                xlP.Paste()

                ' The clipboard is cleared once the paste is done, so the grid text does not stay
                ' on it after the export.
                Clipboard.Clear()
                xlP = Nothing
                ' xlSheet and xlP point to the same sheet. From here on, formatting goes through
                ' ActiveSheet.
                releaseObject1(xlSheet)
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


                ' Any used column wider than 80 after AutoFit is capped at 80 and set to wrap, so
                ' long account names stay readable.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()


                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

                Next i

            End If

            Try
                ' Columns are deleted from right to left so earlier deletions do not shift the
                ' letters of later ones. Starting from A to H, this leaves A (name), B and C
                ' (current-year debit and credit) and D, which holds what was H
                ' (TNETSATBVARIANCEPERC).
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
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                ' Only column B, the current-year debit, gets the Comma number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                ' Selecting B2:G2 and then whole columns right-aligns every amount column,
                ' including any that are now empty after the deletions.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try


                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies a filter to the contiguous data region that starts at
                ' the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try

                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' Row 2 counts as empty when all of cells A to E compare equal to Nothing. With
                ' late-bound comparison, a cell holding 0 or "" also passes. In that case the
                ' whole sheet is cleared and replaced with "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Alerts are suppressed so the file deletion and the closing of the form are not
            ' interrupted by Excel prompts.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                ' The fallback file is deleted whether or not this run wrote it, so an old reply
                ' is never loaded by a later run.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' The form is closed only on this successful path. The error path below leaves it
            ' open.
            Me.Close()
        Catch ex As Exception
            ' This Catch also receives the exception rethrown from the XML block, and shows its
            ' message under the export's title.
            GlobalVariable1.EndProgressBar()

            Windows.Forms.MessageBox.Show("Periodic Payments & Receipts: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Screen updating is restored here so Excel redraws after a failed export.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try

    End Sub

End Class
