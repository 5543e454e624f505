' Builds a Tally balance sheet report inside Excel. An XML export request is built from the
' detail/summary and date options and stored in RequestXML, which is set before
' Response_TallyRequest is called with no arguments. The reply is cleaned and parsed, and its
' account names and amounts are paired into the DGV_Display grid. The grid is then pasted through
' the clipboard into a new worksheet, which is formatted and filtered. The progress bar is
' stopped, and ScreenUpdating and DisplayAlerts are turned back on, on the way out.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_TallyBalanceSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A failed connection, an empty reply, a parse failure or zero grid rows each end with Exit
    ''' Sub, so those paths skip the Me.Close at the end and leave the form open. Only a full run,
    ''' or an exception caught by the outermost handler, reaches Me.Close.
    ''' </summary>
    Sub GenereateBalanceSheet()
        DGV_Display.Rows.Clear()
        Try
            STartProgressBar()
            ' The "Yes"/"No" value is sent as EXPLODEFLAG. If neither button is checked,
            ' DetailsOrSummary keeps whatever value it held before.
            If Rb_Details.Checked = True Then
                DetailsOrSummary = "Yes"
            ElseIf Rb_Summary.Checked = True Then
                DetailsOrSummary = "No"
            End If
            '---------Tally Connection and Status Retriever---------
            Dim Response As String = Nothing
            RequestXML = Nothing
            Try
                ' The gateway option sends no period. The custom option adds SVFROMDATE and
                ' SVTODATE as day/month/year with no zero padding, wrapped in literal quote
                ' characters. If neither option is checked, RequestXML stays Nothing.
                If Rb_TallyGateway_Vch.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Balance Sheet</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>" & DetailsOrSummary & "</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom_Vch.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Balance Sheet</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>" & DetailsOrSummary & "</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Vch.Value.Day & "/" & Dtp_StartDate_Vch.Value.Month & "/" & Dtp_StartDate_Vch.Value.Year & """</SVFROMDATE><SVTODATE TYPE = ""Date"">""" & Dtp_EndDate_Vch.Value.Day & "/" & Dtp_EndDate_Vch.Value.Month & "/" & Dtp_EndDate_Vch.Value.Year & """</SVTODATE></STATICVARIABLES></DESC></BODY></ENVELOPE>"
                End If
                Response = Nothing
                Response = Response_TallyRequest()
                Try
                    ' Removes every "?" from the reply. If Response is Nothing, Replace throws,
                    ' the empty Catch leaves it Nothing, and the check below then exits quietly.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB, comparing a String to Nothing with = also matches an empty string, so an
            ' empty reply exits here without any message.
            If Response = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            ' ----Removing line break and quote entities------
            Try
                Dim text As String = Response
                ' Removes encoded carriage returns, line feeds and &quot; entities from the raw
                ' text before parsing, so names and amounts reach the grid without them.
                Dim pattern As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim result2 As String = pattern.Replace(text, "")
                Response = result2
            Catch ex As Exception

            End Try
            '-----Retreiving XML-----
            Try
                Dim xmldoc As New Xml.XmlDocument
                Dim xmlnode As Xml.XmlNodeList
                Try
                    ' If the text cannot be parsed directly, GetNewXMLFile is given the reply and
                    ' the XML is loaded from test_Db.XML under pfFolderPath instead. That file is
                    ' deleted after the sheet is built.
                    xmldoc.Load(New System.IO.StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    xmldoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' When the root element is ENVELOPE, this absolute path selects the root itself,
                ' so the outer loop normally runs once.
                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")

                '------------------Foreach starts here----------------
                Dim DSPACCNAME As String = Nothing
                ' These are declared outside the loops and cleared before each read, so a
                ' missing child node leaves that cell empty.
                Dim BSMAINAMT As String = Nothing
                ' BSSUBAMT and BSMAINAMT are reset before each read, so a BSAMT node missing
                ' either child yields an empty cell rather than the previous row's value.
                Dim BSSUBAMT As String = Nothing
                For Each xmlnode2 As Xml.XmlNode In xmlnode
                    Dim RowAccounts As Integer = 0
                    ' Account names come from BSNAME/DSPACCNAME and amounts from the sibling BSAMT
                    ' nodes. These are two separate lists that are matched only by their position.
                    For Each xmlnode_Accounts As Xml.XmlNode In xmlnode2.SelectNodes("BSNAME/DSPACCNAME")

                        Try
                            DSPACCNAME = Nothing
                            ' If DSPDISPNAME is missing, SelectSingleNode returns Nothing and
                            ' reading InnerText throws. The Catch then leaves DSPACCNAME as
                            ' Nothing, and the row is still added with a blank name.
                            DSPACCNAME = xmlnode_Accounts.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim RowAmounts As Integer = 0
                        Try
                            For Each xmlnode_Amounts As Xml.XmlNode In xmlnode2.SelectNodes("BSAMT")
                                ' The Nth name is paired with the Nth BSAMT by rescanning the
                                ' amounts for every name. For example, the second name
                                ' (RowAccounts = 1) skips BSAMT 0 and uses BSAMT 1. Names beyond
                                ' the last BSAMT add no row, and extra BSAMT nodes are ignored.
                                If RowAccounts = RowAmounts Then
                                    Try
                                        BSMAINAMT = Nothing
                                        BSMAINAMT = xmlnode_Amounts.SelectSingleNode("BSMAINAMT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        BSSUBAMT = Nothing
                                        BSSUBAMT = xmlnode_Amounts.SelectSingleNode("BSSUBAMT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows.Add()
                                        ' The grid columns are name, sub amount and main amount,
                                        ' in that order, and that order is carried into the sheet.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DSPACCNAME
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = BSSUBAMT
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = BSMAINAMT
                                    Catch ex As Exception
                                    End Try
                                End If
                                RowAmounts += 1
                            Next
                        Catch ex As Exception
                        End Try
                        RowAccounts += 1
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            '-----------Creating New Sheet-----------
            Dim xlNewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName As String = Nothing

            If Rb_Details.Checked = True Then
                SheetName = "BalanceSheet_Details"
            ElseIf Rb_Summary.Checked = True Then
                SheetName = "BalanceSheet_Summary"
            End If
            Try
                ' The new sheet is named from what ListOfSheetNames returns for the base name. If
                ' that call throws, the sheet keeps the default name Excel gave it.
                Dim ExistingSheetName As String = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ExistingSheetName
            Catch

            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            '----------Inserting The Grid Values into Excel Sheet---------
            Dim j As Integer = 0
            ' Row 1 gets the grid's header texts, which is why the data is pasted from row 2.
            For j = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_Display.Columns(j).HeaderText.ToString()
            Next

            Dim xlSheets As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheets
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Copying without header text puts only the data rows on the clipboard as
                ' tab-separated text. Whatever the user had on the clipboard is overwritten and
                ' then cleared after the paste.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText ' ClipBoard Copy
                DGV_Display.SelectAll()
                Dim DataObj As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(DataObj, TextDataFormat.UnicodeText)
                ' & binds looser than +, so RowCount + 1 is added before concatenation. For 3
                ' columns and 10 rows, the target is "A2:C11".
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select() 'select range from A2 to last column and last row
                .Paste() 'paste
                Clipboard.Clear()
            End With
            releaseObject1(xlSheets)
            ' Tab colour index 33 marks the generated sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop 'aligns to top
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft 'aligns to left
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft 'aligns column A to left
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select() 'selects row 2
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True 'this is a freeze windows option in excel
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'moves cursor to A1
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter 'allign to center vertically
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'allign to center horizontally
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True 'makes text bold
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
            ' long account names stay readable.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Column A, the names, is left-aligned and columns B through Z, the amounts, are
                ' right-aligned. This overrides the left alignment given to the used range above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' The header row is left-aligned here, which replaces the centering applied to row
                ' 1 earlier. Columns are autofitted once more afterwards.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Catch ex As Exception

            End Try

            EndProgressBar()

            Try
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter for the region around A1 of the active sheet.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' The follow-up layout step is chosen by the same radio buttons that chose
                ' EXPLODEFLAG, and any error it raises is ignored.
                If Rb_Details.Checked = True Then
                    ReArrangeTables()
                ElseIf Rb_Summary.Checked = True Then
                    ReArrangeTables4Summary()
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' This handler does not exit, so control falls through to Me.Close and the Excel
            ' settings are restored below.
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try

        ' ScreenUpdating and DisplayAlerts are turned back on after the form closes, on both the
        ' success path and the outer-error path.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

End Class
