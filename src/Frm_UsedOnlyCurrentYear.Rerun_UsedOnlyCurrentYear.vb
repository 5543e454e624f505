' Rebuilds the report of accounts used only in the current year: a stored request is sent through
' Response_TallyRequest, and the XML reply is turned into rows of the Dgv_Display grid, which are
' then copied into a new worksheet of the running Excel instance. Each account name under the
' ENVELOPE root is paired by position with the account-info node of the same index, whose opening,
' debit, credit and closing amounts fill one grid row. Rows that should not appear lose their name
' in column 0, and the sheet later deletes every row whose column A is blank, so the grid code and
' the sheet cleanup act together as one filter. Screen updating is switched back on, and the
' progress bar ended, on every way out of the method, including caught errors.
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO
Imports System.Security.Cryptography
Imports System.Data.OleDb
Partial Public Class Frm_UsedOnlyCurrentYear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid is filled completely before anything is written to Excel, because the sheet
    ''' receives its data by copying the grid through the clipboard. The grid layout built here (0
    ''' name, 1 and 2 opening amount, 3 debit, 4 credit, 5 and 6 closing amount) is what the later
    ''' column deletions and formatting ranges depend on.
    ''' </summary>
    Public Sub Rerun_UsedOnlyCurrentYear()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dgv_Display.Rows.Clear()
        Dim Str_Emp As String = Nothing
        RequestXML = Nothing
        Try
            STartProgressBar()
            ' RequestXML is set from gReSecFld before Response_TallyRequest is called without
            ' arguments; the string it returns is the XML parsed below.
            RequestXML = gReSecFld

            Str_Emp = Nothing
            Str_Emp = Response_TallyRequest()

            ' If the reply is Nothing, Replace throws, the empty Catch swallows it, and Str_Emp
            ' stays Nothing so the check further down ends the run.
            Try
                Str_Emp = Str_Emp.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

        Catch ex As Exception

            ' Only an error outside the inner Try blocks, such as in the request call, reaches
            ' here; the user is told and nothing is added to the grid or a sheet.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True

            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try
        ' In Visual Basic a String compared with = Nothing is also True for an empty string, so
        ' both a null and an empty reply end the run with no message.
        If (Str_Emp = Nothing Or Str_Emp = Nothing) Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            Try
                Dim doc As New XmlDocument()
                doc.Load(New StringReader(Str_Emp))
                Dim xNode As XmlNodeList
                Dim xNodeList As XmlNodeList
                ' An absolute path matches only the document's root element, so the outer loop
                ' runs at most once, and only when the root is ENVELOPE.
                xNode = doc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim _Name As String = ""

                Dim _ClID As String = ""
                Dim _EMPID As String = ""

                For Each xnode1 As XmlNode In xNode

                    ' j counts DSPACCNAME nodes. For each one the inner loop scans all DSPACCINFO
                    ' nodes and acts only on the one whose position i equals j, so the third name
                    ' is paired with the third info node; a name with no info node at its position
                    ' adds no row.
                    Dim j As Integer = 0
                    Dim xNode4 As XmlNodeList = xnode1.SelectNodes("DSPACCNAME")
                    For Each xdeptnode1 As XmlNode In xNode4
                        ' Reset per name so a node without DSPDISPNAME gives an empty name instead
                        ' of the previous account's.
                        _Name = ""

                        Try
                            _Name = xdeptnode1.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim i As Integer = 0
                        Try
                            xNodeList = xnode1.SelectNodes("DSPACCINFO")
                            For Each xdeptnode As XmlNode In xNodeList
                                If Not (j = i) Then
                                Else

                                    Dim _Name1 As String = Nothing
                                    Dim Dr As String = Nothing
                                    Dim Cr As String = Nothing
                                    Dim Tot As String = Nothing

                                    ' SelectSingleNode returns Nothing for a missing child, so
                                    ' InnerText throws and the empty Catch leaves that amount as
                                    ' Nothing rather than dropping the row.
                                    Try
                                        _Name1 = xdeptnode.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        Dr = xdeptnode.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        Cr = xdeptnode.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        Tot = xdeptnode.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' A row is added for every matched pair, even one blanked
                                    ' below, so RowCount counts pairs rather than accounts kept in
                                    ' the report.
                                    Dgv_Display.Rows.Add()

                                    ' Columns 2 and 6 are not set here; they are filled later by
                                    ' the sign split of the opening and closing amounts. Minus
                                    ' signs are removed from the debit only.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = _Name
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = _Name1
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = If(Dr, "").Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = Cr
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = Tot

                                    ' An account whose opening text equals its closing text is
                                    ' dropped unless it has both a debit and a credit entry.
                                    ' Blanking clears the name in column 0, and that empty name is
                                    ' what removes the row from the sheet later.
                                    If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value Then
                                        If (Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value <> "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value <> "") Then
                                        Else
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""

                                        End If
                                    End If
                                    ' Any account whose name contains "Profit & Loss" is blanked
                                    ' the same way.
                                    If _Name.Contains("Profit & Loss") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                    End If
                                    ' A row with neither an opening nor a closing amount is
                                    ' blanked too.
                                    If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = "" Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                    End If


                                    ' The opening and closing amounts are rewritten from the raw
                                    ' values even after blanking, so a blanked row can regain
                                    ' amounts; it still disappears from the sheet because column 0
                                    ' stays empty. A value with a minus sign goes without it into
                                    ' the first column of its pair, any other value into the
                                    ' second: "-1500.00" puts "1500.00" in column 1 and leaves
                                    ' column 2 as it was, while "2000.00" puts "2000.00" in column
                                    ' 2 and empties column 1.
                                    If If(_Name1, "").Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = _Name1.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = _Name1
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                    End If
                                    If If(Tot, "").Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = Tot.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = Tot
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    End If
                                End If
                                ' i advances for every info node, matched or not, so positions
                                ' stay aligned with j.
                                i += 1
                            Next
                        Catch ex As Exception

                        End Try
                        j += 1
                    Next
                Next

                ' Starts at 1 so the name column keeps its default alignment.
                For i = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                ' GFName is passed below as Fname to ListOfSheetNames, whose result names the new
                ' sheet.
                GFName = "Acc_OnlyCurrentYear"
                ' Zero rows means no name was paired with an info node. Blanked rows still count,
                ' so a reply whose accounts were all filtered out passes this check and is caught
                ' later by the empty-sheet test.
                If Dgv_Display.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("A/cs used only in Current Year: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub

                End If
                Try
                    ' An unsaved workbook's FullName has no path separator. A saved workbook gets
                    ' a new workbook opened for the report, while an unsaved one receives the
                    ' sheet directly.
                    If (Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/")) = True Then
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else
                    End If

                    ' Adding a worksheet activates it, and every later ActiveSheet call depends on
                    ' the report sheet staying active.
                    Dim currentsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim Fname = GFName
                    ' A naming error is ignored, leaving Excel's default sheet name.
                    Try

                        Dim vSheetName = ListOfSheetNames(Fname)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = vSheetName
                    Catch
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    ' Row 1 takes the grid header texts, so sheet column A onward mirrors grid
                    ' column 0 onward.
                    For h As Integer = 0 To Dgv_Display.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1) = Dgv_Display.Columns(h).HeaderText.ToString()
                    Next

                    Dim xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With xlWorkSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True

                        ' Header text is left out of the copy because row 1 already holds it. The
                        ' paste target starts at A2 and ends at row RowCount + 1, so 10 grid rows
                        ' fill rows 2 to 11.
                        Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_Display.SelectAll()
                        Dim clipText As String = TryCast(Dgv_Display.GetClipboardContent().
                                                         GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
                        .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()

                        .Paste()
                        ' Cleared after the paste so the grid text is not left on the user's
                        ' clipboard.
                        Clipboard.Clear()
                    End With

                    releaseObject1(xlWorkSheet)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    End With
                    ' Selecting row 2 before setting FreezePanes freezes only the header row.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                        .VerticalAlignment = XlVAlign.xlVAlignCenter
                    End With
                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                        .HorizontalAlignment = XlHAlign.xlHAlignCenter
                    End With
                    With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                        .bold = True
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    ' After autofit, every used column is capped at a width of 80, so a long
                    ' account name cannot stretch column A without limit.
                    For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                    Next
                    Try

                    Catch ex As Exception

                    End Try
                    ' E is deleted before D so that D still refers to the original debit column.
                    ' Afterwards the sheet holds A name, B and C opening amount, D and E closing
                    ' amount.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete()
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete()
                    Catch ex As Exception

                    End Try
                    Try

                    Catch ex As Exception

                    End Try

                    Try
                        ' Deletes sheet row 2 only when its column A is empty.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").EntireRow.Delete()
                    Catch ex As Exception

                    End Try
                    Try
                        ' Deletes every row whose column A is blank, which covers each row blanked
                        ' in the grid. SpecialCells raises an error when there is no blank cell,
                        ' and the empty Catch absorbs it.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception

                    End Try
                    Try
                        ' B:E are the four amount columns left after the deletions.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:E").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try
                    Try

                        Call HormoniseColName()
                        Call HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Try
                        ' Applied to whole columns, this right-aligns the B:G header cells too,
                        ' replacing the centring set on row 1 earlier.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try


                    ' With alerts off, the Worksheet.Delete below runs without Excel's
                    ' confirmation prompt.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False


                    Try
                        ' An empty A2 means nothing was left below the header. The report sheet is
                        ' deleted and the user is told.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Delete()
                            EndProgressBar()
                            MessageBox.Show("A/cs used only in Current Year: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                        Else
                        End If
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception
                    ' An error while writing to Excel ends here; the grid stays filled and the
                    ' sheet may be partly built.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("A/cs used only in Current Year: " & ex.Message,
                                    "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' Errors while parsing the reply or filling the grid come here; the progress bar
                ' is ended just after this Try.
                MessageBox.Show("A/cs used only in Current Year: " & ex.Message,
                                "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try

            EndProgressBar()
        End If

    End Sub

End Class
