' Fetches voucher data from Tally through GlobalVariable1's request helpers, turns each voucher's
' ledger entries into rows of DGV_Display_Vch, and exports that grid to a new worksheet in the
' add-in's active workbook. Journal_Voucher runs the steps in a fixed order: send the request,
' clean the response text, parse the XML, fill the grid, reduce the amount cells to digits and
' dots, then paste the grid through the clipboard and format the sheet. If loading the XML from
' the string fails, it is loaded from a file on disk instead. The form's radio buttons and check
' boxes are read after the paste. They decide whether summary rows are pruned and whether the
' Narration and Party Name columns are kept.
Imports System.Data.OleDb
Imports System.Xml
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles one fetch-to-sheet run per call. On a handled failure it ends the progress bar,
    ''' turns Excel's ScreenUpdating back on and shows a message box before leaving. A response of
    ''' Nothing ends the method quietly. The form closes itself only after a non-empty export.
    ''' </summary>
    Public Sub Journal_Voucher()
        GlobalVariable1.STartProgressBar()
        Dim ResString As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        Try
            ' RequestXML is cleared and then set from gReSecFld before Response_TallyRequest is
            ' called. Any exception from this outer block is reported as a Tally connection error,
            ' and the method stops.
            GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
            ResString = Nothing
            ResString = GlobalVariable1.Response_TallyRequest()
            Try
                ' Question marks are dropped from the whole response text. If ResString is
                ' Nothing, Replace throws and the error is swallowed here, so the Nothing check
                ' further down is what stops the method.
                ResString = ResString.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End Try
        Try
            ' HttpReplace is called a second time, after the request block has finished. Errors
            ' from either call are ignored.
            GlobalVariable1.HttpReplace()
        Catch ex As Exception
        End Try
        ' With no response text there is nothing to parse. Only the progress bar is closed and no
        ' message is shown.
        If ResString = Nothing Then
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End If
        Try
            Dim xmlString As String
            xmlString = ResString
            ' Encoded CR/LF entities and &quot; are removed before parsing, so multi-line text
            ' collapses onto one line. For example, "Line1&#13;&#10;Line2" becomes "Line1Line2",
            ' and quote characters disappear from names and narration.
            Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
            Dim Result As String = rgx.Replace(xmlString, "")
            ResString = Result
        Catch ex As Exception
        End Try

        Try
            Dim xmlDoc As New XmlDocument()
            Try
                ' Parsing straight from the string is tried first. If the text is not well-formed
                ' XML, GetNewXMLFile is given the same text and the document is then loaded from
                ' test_Db.XML under pfFolderPath. That same file is deleted near the end of an
                ' export that produced rows.
                xmlDoc.Load(New StringReader(ResString))
            Catch ex As Exception
                GetNewXMLFile(ResString)
                xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            ' Only VOUCHER elements at exactly ENVELOPE/BODY/DATA/TALLYMESSAGE are read. An empty
            ' list leaves the grid empty, which later produces the no-records message.
            Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
            For Each node As XmlNode In nodes
                ' Each header field stays Nothing when its child element is absent.
                ' SelectSingleNode then returns Nothing, the InnerText access throws into the
                ' empty Catch, and the matching grid cell is left empty.
                Dim v_date As String = Nothing
                Dim v_type As String = Nothing
                Dim v_number As String = Nothing
                Dim v_date_new As String = Nothing
                Dim v_Mailing As String = Nothing
                Dim v_narration As String = Nothing
                Try
                    v_date = node.SelectSingleNode("DATE").InnerText
                Catch ex As Exception
                End Try
                Try
                    v_type = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                Catch ex As Exception
                End Try
                Try
                    v_number = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                Catch ex As Exception
                End Try
                Try
                    v_Mailing = node.SelectSingleNode("PARTYLEDGERNAME").InnerText
                Catch ex As Exception
                End Try
                Try
                    v_narration = node.SelectSingleNode("NARRATION").InnerText
                Catch ex As Exception
                End Try

                Try
                    ' DATE is expected as yyyyMMdd and is shown as day, month name, year; for
                    ' example "20240331" becomes "31 " & getMonthName("03") & " 2024". A voucher
                    ' with no DATE element, or one shorter than eight characters, leaves the date
                    ' cell empty.
                    If v_date IsNot Nothing AndAlso v_date.Length >= 8 Then
                        v_date_new = CDate(CStr(v_date.Substring(6, 2)) & "/" & CStr(v_date.Substring(4, 2)) & "/" & CStr(v_date.Substring(0, 4)))

                        v_date_new = v_date.Substring(6, 2) & " " & getMonthName(v_date.Substring(4, 2)) & " " & v_date.Substring(0, 4)
                    End If
                Catch ex As Exception
                    v_date_new = v_date.Substring(6, 2) & " " & getMonthName(v_date.Substring(4, 2)) & " " & v_date.Substring(0, 4)
                End Try
                ' One grid row is added for the voucher itself. Column indexes are: 0 date, 1
                ' ledger, 2 voucher type, 3 voucher number, 4 amount text containing a minus sign,
                ' 5 any other amount, 6 party ledger name, 7 narration.
                Me.DGV_Display_Vch.Rows.Add()
                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(0).Value = v_date_new
                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(2).Value = v_type
                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(3).Value = v_number
                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(6).Value = v_Mailing
                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(7).Value = v_narration

                ' Ledger entries are read in document order. The first entry (ind = 0) is written
                ' into the voucher's own row. Every later entry adds a new row that repeats date,
                ' type, number and party but leaves narration empty, so narration appears once per
                ' voucher.
                Dim nodes2 As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                Dim ind As Integer = 0
                For Each node2 As XmlNode In nodes2
                    If ind = 0 Then
                        Dim ledger = ""
                        Dim amt = ""
                        ' If LEDGERNAME is missing, both ledger and amount stay empty strings. If
                        ' only AMOUNT is missing, the ledger name is kept and the empty amount
                        ' lands in column 5.
                        Try
                            ledger = node2.SelectSingleNode("LEDGERNAME").InnerText
                            amt = node2.SelectSingleNode("AMOUNT").InnerText
                        Catch ex As Exception
                        End Try
                        Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(1).Value = ledger
                        ' The sign decides the column: any '-' in the text sends the value to
                        ' column 4, otherwise it goes to column 5. With '=', only the piece
                        ' between the first and second '=' is kept. For example, "a=-₹ 500" gives
                        ' "-₹ 500" and then "500". Without '=', "-500.00" becomes "500.00".
                        If amt.Contains("-") Then
                            If amt.Contains("=") Then
                                Dim AmtArr As String() = amt.Split("="c)
                                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(4).Value = AmtArr(1).Replace("-₹ ", "")
                            Else
                                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                            End If
                        Else
                            ' For text without a minus sign that contains '=', the second piece
                            ' loses " ₹ " (space, rupee sign, space), so "x= ₹ 250" becomes "250".
                            ' Any symbol left over is removed later by the digit filter.
                            If amt.Contains("=") Then
                                Dim AmtArr As String() = amt.Split("="c)
                                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(5).Value = AmtArr(1).Replace(" ₹ ", "")
                            Else
                                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                            End If
                        End If
                    Else
                        ' The extraction here is the same as for the first entry, so a change to
                        ' the amount rules has to be made in both branches to keep rows
                        ' consistent.
                        Me.DGV_Display_Vch.Rows.Add()
                        Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(0).Value = v_date_new
                        Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(2).Value = v_type
                        Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(3).Value = v_number
                        Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(6).Value = v_Mailing
                        Dim ledger = ""
                        Dim amt = ""
                        Try
                            ledger = node2.SelectSingleNode("LEDGERNAME").InnerText
                            amt = node2.SelectSingleNode("AMOUNT").InnerText
                        Catch ex As Exception
                        End Try
                        Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(1).Value = ledger
                        If amt.Contains("-") Then
                            If amt.Contains("=") Then
                                Dim AmtArr As String() = amt.Split("="c)
                                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(4).Value = AmtArr(1).Replace("-₹ ", "")
                            Else
                                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                            End If
                        Else
                            If amt.Contains("=") Then
                                Dim AmtArr As String() = amt.Split("="c)
                                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(5).Value = AmtArr(1).Replace(" ₹ ", "")
                            Else
                                Me.DGV_Display_Vch.Rows(Me.DGV_Display_Vch.RowCount - 1).Cells(5).Value = amt
                            End If
                        End If

                    End If
                    ind = ind + 1
                Next
            Next
        Catch ex As Exception
            ' Any unhandled error while parsing or filling the grid abandons the run and shows the
            ' error text. Rows already added stay in the grid.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
        Try
            Dim PartynameIs As String
            ' This second pass over every grid row turns the two amount columns into plain
            ' numbers. Column 4 first loses all minus signs, then both columns keep only digits
            ' and '.', so "₹ 1,234.50" becomes "1234.50". For Each walks the string as it was when
            ' the loop began, and each Replace removes every copy of an unwanted character at
            ' once. Cells that are Nothing are skipped and stay empty.
            For PartynameRow As Integer = 0 To Me.DGV_Display_Vch.Rows.Count - 1
                If Not Me.DGV_Display_Vch.Rows(PartynameRow).Cells(4).Value Is Nothing Then
                    Me.DGV_Display_Vch.Rows(PartynameRow).Cells(4).Value = Me.DGV_Display_Vch.Rows(PartynameRow).Cells(4).Value.ToString.Replace("-", "")
                    PartynameIs = DGV_Display_Vch.Rows(PartynameRow).Cells(4).Value
                    If PartynameIs <> Nothing Then
                        For Each c As Char In PartynameIs
                            Select Case c
                                Case "0"c To "9"c, "."c
                                Case Else : PartynameIs = PartynameIs.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    Me.DGV_Display_Vch.Rows(PartynameRow).Cells(4).Value = PartynameIs
                End If
                If Not Me.DGV_Display_Vch.Rows(PartynameRow).Cells(5).Value Is Nothing Then
                    PartynameIs = DGV_Display_Vch.Rows(PartynameRow).Cells(5).Value
                    If PartynameIs <> Nothing Then
                        For Each c As Char In PartynameIs
                            Select Case c
                                Case "0"c To "9"c, "."c
                                Case Else : PartynameIs = PartynameIs.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    Me.DGV_Display_Vch.Rows(PartynameRow).Cells(5).Value = PartynameIs
                End If
            Next
        Catch ex As Exception
        End Try

        ' This alignment affects only the grid display. The sheet's alignment is set separately
        ' after pasting.
        Me.DGV_Display_Vch.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.DGV_Display_Vch.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        If GlobalVariable1.GFName = "JournalRegister_Details" Then
            GlobalVariable1.GFName = "JournalRegister_Details"
        ElseIf GlobalVariable1.GFName = "JournalRegister_Summary" Then
            GlobalVariable1.GFName = "JournalRegister_Summary"
        End If
        ' An empty grid means no voucher was found. A message is shown, no sheet is created and
        ' the form stays open.
        If Me.DGV_Display_Vch.RowCount = 0 Then
            EndProgressBar()
            MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            ' The new sheet is inserted directly after the currently active sheet and becomes the
            ' active sheet. Every following ActiveSheet call relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName As String = GlobalVariable1.GFName
            Try
                ' The sheet name comes from ListOfSheetNames keyed by GFName. If the lookup or the
                ' rename fails, Excel's default name is kept.
                Dim HoursStrStt As String = GlobalVariable1.ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = HoursStrStt
            Catch
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 receives the grid's header texts in grid column order. The data is pasted
            ' below it.
            For cnt As Integer = 0 To Me.DGV_Display_Vch.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt + 1) = Me.DGV_Display_Vch.Columns(cnt).HeaderText.ToString
            Next
            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A1").EntireRow.Font.Bold = True
            End With
            ' Data rows go through the clipboard as Unicode tab-separated text without headers,
            ' which is why pasting starts at A2. The target range ends at the column letter
            ' ConvertToLetter returns for the grid's column count and at row RowCount + 1. For
            ' example, 10 grid rows end on row 11.
            Me.DGV_Display_Vch.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Me.DGV_Display_Vch.SelectAll()
            Dim s As String = TryCast(Me.DGV_Display_Vch.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(s, TextDataFormat.UnicodeText)
            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A2:" & ConvertToLetter(Me.DGV_Display_Vch.ColumnCount) & CStr(Me.DGV_Display_Vch.RowCount + 1)).Select()
                .Paste()
            End With
            Clipboard.Clear()
            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            With Globals.ThisAddIn.Application.ActiveSheet
                .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft ' to set the entire rows in sheet to be left aligned
            End With
            With Globals.ThisAddIn.Application.ActiveSheet
                .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            End With
            With Globals.ThisAddIn.Application.ActiveSheet
                ' Row 2 is selected before FreezePanes is set, so the freeze falls above it and
                ' the header row stays visible while scrolling.
                .Rows(2).Select()
            End With
            With Globals.ThisAddIn.Application.ActiveSheet
                .Application.ActiveWindow.FreezePanes = True
            End With
            With Globals.ThisAddIn.Application.ActiveSheet
                .cells(1, 1).select
            End With
            With Globals.ThisAddIn.Application.ActiveSheet
                .Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                .Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .cells(1, 1).EntireRow.font.bold = True
            End With
            With Globals.ThisAddIn.Application.ActiveSheet
                .columns.autofit
            End With
            Dim col As Object
            ' After autofit, any used column wider than 80 is capped at 80 and set to wrap, so
            ' long text grows in height instead of width.
            For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth() > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80 'Default Value
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
            Next
            Try
                ' Columns E and F hold the cleaned amounts and get the Comma style. Errors from
                ' applying it are ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Column A (dates) and columns D, E and F (voucher number and both amounts) are
                ' right-aligned. This overrides the left alignment set on the used range above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            ' Details mode keeps every row. Summary mode deletes each sheet row whose column E is
            ' blank, meaning every ledger line whose amount had no minus sign. If column E has no
            ' blanks, SpecialCells raises an error, which is ignored.
            If Rb_Details_Vch.Checked = True Then

            ElseIf Rb_Summary_Vch.Checked = True Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception
                End Try
            End If

            'as per narration 
            If Chk_Narration_Vch.Checked = True Then

            Else
                ' When the narration option is off, header cells from column 50 down to column 1
                ' are checked, and any column headed "Narration" is deleted. Walking right to left
                ' keeps columns not yet checked from shifting when one is removed. Headers beyond
                ' column 50 are not examined.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim intCounter As Integer
                    intCounter = 50
                    Do
                        With Globals.ThisAddIn.Application.ActiveSheet
                            If .Cells(1, intCounter).Value = "Narration" Then
                                With Globals.ThisAddIn.Application.ActiveSheet
                                    .Columns(intCounter).Select
                                End With
                                Globals.ThisAddIn.Application.Selection.Delete
                            End If
                        End With

                        intCounter = intCounter - 1
                    Loop Until intCounter < 1
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception

                End Try
            End If
            'as per PartyName 
            If Chk_PartyLedgerName_Vch.Checked = True Then

            Else
                ' The same right-to-left scan runs for the "Party Name" header when party names
                ' are not wanted. It matches by header text, so a narration column removed just
                ' before does not affect it.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim intCounter As Integer
                    intCounter = 50
                    Do
                        With Globals.ThisAddIn.Application.ActiveSheet
                            If .Cells(1, intCounter).Value = "Party Name" Then
                                With Globals.ThisAddIn.Application.ActiveSheet
                                    .Columns(intCounter).Select
                                End With
                                Globals.ThisAddIn.Application.Selection.Delete
                            End If
                        End With

                        intCounter = intCounter - 1
                    Loop Until intCounter < 1
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception

                End Try
            End If

            Globals.ThisAddIn.Application.Cells(1, 1).select
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Try
                ' The fallback parse file is removed once the sheet is built. If it was never
                ' created, nothing happens.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                ' HormoniseColName and HormoniseWorksheetName run last, on the finished sheet.
                ' Their errors are ignored so the form still closes.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form closes here, and DisplayAlerts and ScreenUpdating are then switched on
            ' again for Excel.
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If

    End Sub

End Class
