' Sends a stored request to Tally, strips escaped line breaks and quotes from the reply, and
' parses it as XML. It then fills Dgv_Display with one row per asset display name, copies the grid
' into a new Excel worksheet through the clipboard, and formats that sheet. Rerun_FixedAssets
' passes its request through the shared RequestXML field. It relies on helpers of the form such as
' Response_TallyRequest, ListOfSheetNames and ConvertToLetter. The grid's seven columns are filled
' in a fixed order: name, two day values, opening balance, additions, depreciation and closing
' balance. Numbers are copied as the text received, with no parsing.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions


Partial Public Class Frm_FixedAssets
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole body sits in an outer Try, so any error not caught by an inner block ends the
    ''' progress bar, shows the message with an Information icon and turns screen updating back on.
    ''' </summary>
    Sub Rerun_FixedAssets()
        Try
            Call STartProgressBar()
            Dim reply As String = Nothing
            ' The request text is placed in the shared RequestXML field before
            ' Response_TallyRequest is called, and that call takes no arguments.
            RequestXML = Nothing
            Try
                RequestXML = gReSecFld
                reply = Nothing
                reply = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the reply. If reply is Nothing, Replace
                    ' throws a NullReferenceException, which the empty Catch swallows, so the
                    ' empty-reply check below still runs.
                    reply = reply.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failure while contacting Tally ends the progress bar and restores screen
                ' updating before the method returns.
                Call EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try

            ' For a String, "= Nothing" is also true for "", so an empty reply exits here just
            ' like a null one.
            If reply = Nothing Then
                Call EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: No response received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                Dim input As String = reply
                ' The alternation lists the CR+LF pair first, so it is removed as one match. Text
                ' that spanned a line break joins with no space: "Plant&#13;&#10;Machinery"
                ' becomes "PlantMachinery".
                Dim pattern1 As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim r1 As New Regex(pattern1, RegexOptions.Compiled)
                ' Escaped quotes are dropped, not turned into quote characters, so
                ' "&quot;Car&quot;" becomes "Car".
                Dim result1 As String = r1.Replace(input, "")
                reply = result1
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As New XmlDocument()
                Try
                    ' If the cleaned text does not parse, GetNewXMLFile is given the reply and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. If that load
                    ' also fails, the error reaches the outer Catch below.
                    xmlDoc.Load(New StringReader(reply))
                Catch ex As Exception
                    Call GetNewXMLFile(reply)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path "/ENVELOPE" matches only a root element named ENVELOPE, so the
                ' outer loop runs at most once. A root with any other name yields no rows.
                Dim docNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Each field has a scratch string and a list filled in document order. Grid row i
                ' pairs the i-th entry of every list.
                Dim TNETSAVCHNAME As String = Nothing
                Dim TNETSAVCHNAMEDetails As New ArrayList
                Dim TNETSAFARDAYS1 As String = Nothing
                Dim TNETSAFARDAYS1Details As New ArrayList
                Dim TNETSAFARDAYS2 As String = Nothing
                Dim TNETSAFARDAYS2Details As New ArrayList
                Dim TNETSAFAROPBAL As String = Nothing
                Dim TNETSAFAROPBALDetails As New ArrayList
                Dim TNETSAFARADDITIONS As String = Nothing
                Dim TNETSAFARADDITIONSDetails As New ArrayList
                Dim TNETSAFARDEPRN As String = Nothing
                Dim TNETSAFARDEPRNDetails As New ArrayList
                Dim TNETSAFARCLBAL As String = Nothing
                Dim TNETSAFARCLBALDetails As New ArrayList

                For Each Node As XmlNode In docNodes

                    ' Only display names nested under TNETSAVCHNAME are read. Their count,
                    ' dt4.Count, sets how many grid rows are added below.
                    Dim dt4 As XmlNodeList = Node.SelectNodes("TNETSAVCHNAME/TNETSAVCHDISPNAME") 'TNETSAVCHNAME'
                    For Each node4 As XmlNode In dt4
                        Try
                            TNETSAVCHNAME = node4.InnerText
                            Call TNETSAVCHNAMEDetails.Add(TNETSAVCHNAME)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The two day values come from separate children of TNETSAFARDAYS and go to
                    ' grid columns 1 and 2.
                    Dim dt5 As XmlNodeList = Node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS1") 'TNETSAFARDAYS'
                    For Each node5 As XmlNode In dt5
                        Try
                            TNETSAFARDAYS1 = node5.InnerText
                            Call TNETSAFARDAYS1Details.Add(TNETSAFARDAYS1)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim dt6 As XmlNodeList = Node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS2") 'TNETSAFARDAYS'
                    For Each node6 As XmlNode In dt6
                        Try
                            TNETSAFARDAYS2 = node6.InnerText
                            Call TNETSAFARDAYS2Details.Add(TNETSAFARDAYS2)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The opening balance, additions, depreciation and closing balance are read
                    ' from direct children of ENVELOPE. InnerText keeps each value exactly as
                    ' Tally sent it.
                    Dim dt7 As XmlNodeList = Node.SelectNodes("TNETSAFAROPBAL") 'TNETSAFAROPBAL'
                    For Each node7 As XmlNode In dt7
                        Try
                            TNETSAFAROPBAL = node7.InnerText
                            Call TNETSAFAROPBALDetails.Add(TNETSAFAROPBAL)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim dt8 As XmlNodeList = Node.SelectNodes("TNETSAFARADDITIONS") 'TNETSAFARADDITIONS'
                    For Each node8 As XmlNode In dt8
                        Try
                            TNETSAFARADDITIONS = node8.InnerText
                            Call TNETSAFARADDITIONSDetails.Add(TNETSAFARADDITIONS)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim dt9 As XmlNodeList = Node.SelectNodes("TNETSAFARDEPRN") 'TNETSAFARDEPRN'
                    For Each node9 As XmlNode In dt9
                        Try
                            TNETSAFARDEPRN = node9.InnerText
                            Call TNETSAFARDEPRNDetails.Add(TNETSAFARDEPRN)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim dt10 As XmlNodeList = Node.SelectNodes("TNETSAFARCLBAL") 'TNETSAFARCLBAL'
                    For Each node10 As XmlNode In dt10
                        Try
                            TNETSAFARCLBAL = node10.InnerText
                            Call TNETSAFARCLBALDetails.Add(TNETSAFARCLBAL)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Rows follow the name count. If another list is shorter, its indexer throws
                    ' ArgumentOutOfRangeException, which is caught per cell and leaves the cell
                    ' blank. Example: three names and two opening balances give three rows, and
                    ' the third row has an empty column 3. Values beyond the name count are never
                    ' shown.
                    For i = 0 To dt4.Count - 1
                        Dgv_Display.Rows.Add()
                        Try
                            ' RowCount - 1 addresses the row added just above, so each cell write
                            ' lands in the newest row.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = TNETSAVCHNAMEDetails(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = TNETSAFARDAYS1Details(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = TNETSAFARDAYS2Details(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = TNETSAFAROPBALDetails(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = TNETSAFARADDITIONSDetails(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = TNETSAFARDEPRNDetails(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = TNETSAFARCLBALDetails(i)
                        Catch ex As Exception
                        End Try

                    Next

                Next

            Catch ex As Exception
                ' A parse or grid error ends the progress bar and restores screen updating before
                ' the method returns, so no sheet is created.
                Call EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' GFName is both the base name for the new sheet and the name used later to delete it
            ' when it turns out empty.
            GFName = "FixedAssets"

            ' Comparing an Integer with Nothing compares it with 0, so an empty grid exits before
            ' any worksheet is added.
            If Dgv_Display.RowCount = Nothing Then
                Call EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' The new sheet is added after the active sheet and becomes active itself, so every
            ' later ActiveSheet reference means this new sheet.
            Dim Sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim element As String = GFName
            Try
                'Check to see if the worksheet name already exists. 
                Dim newName As String = ListOfSheetNames(element)
                Globals.ThisAddIn.Application.ActiveSheet.Name = newName
            Catch

            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Dim x As Integer = 0

            For x = 0 To Dgv_Display.Columns.Count - 1
                ' Header text goes in row 1. Excel columns are 1-based, so grid column x goes to
                ' sheet column x + 1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1) = Dgv_Display.Columns(x).HeaderText.ToString()
            Next

            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A1").EntireRow.Font.Bold = True
            End With

            ' Leaving headers out of the clipboard copy means one Paste puts only data rows into
            ' the block under the headers written above. The clipboard holds tab-separated Unicode
            ' text.
            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Dgv_Display.SelectAll()
            Dim dataObj As DataObject = Dgv_Display.GetClipboardContent()
            Dim str1 As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
            System.Windows.Forms.Clipboard.SetText(str1, TextDataFormat.UnicodeText)
            With Globals.ThisAddIn.Application.ActiveSheet
                ' Because + binds tighter than &, the row number is computed before joining. With
                ' 7 columns and 3 rows, and ConvertToLetter giving "G" for 7, the target is A2:G4.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
            End With

            ' The paste fills the range selected above. The clipboard is then cleared so the grid
            ' text does not linger there.
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            System.Windows.Forms.Clipboard.Clear()

            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each column is selected first so that Selection.ColumnWidth reads that column's
            ' width. Any column wider than 80 is capped at 80 and set to wrap text.
            For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
            Next

            Try
                ' Columns A and B, the name and first day value, are left aligned. Columns C to G
                ' are right aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Try
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            ' Turning DisplayAlerts off stops Excel from asking for confirmation when the sheet is
            ' deleted below.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                ' If A1 is still empty after the headers and paste, the sheet named GFName is
                ' removed and the user is told that no records were found. Any error here is
                ' ignored.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    Call EndProgressBar()
                    MessageBox.Show("Fixed Asset Analysis: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If

            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Call EndProgressBar()

            Try
                ' Grid columns 3 to 6 land in sheet columns D to G, so the Comma style covers
                ' opening balance, additions, depreciation and closing balance.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Call EndProgressBar()
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show("Fixed Asset Analysis: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Call EndProgressBar()
        End Try
    End Sub


End Class
