' Runs a stored report request through the shared GlobalVariable1 helpers, parses the XML reply
' into rows of particulars, total amount and voucher count, and shows them in Dgv_Display. It then
' copies the grid into a new Excel worksheet and formats it. GlobalVariable1 holds the shared
' state: GFName names the report in messages and is the key for the sheet name, and RequestXML
' carries the request. The progress bar is started first and ended on every exit path except the
' silent exit for an empty reply.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Cashwithdraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nested Try blocks each end the progress bar, show the error prefixed with GFName, restore
    ''' ScreenUpdating and leave the method, so a failure at any stage does not fall through to the
    ''' worksheet code.
    ''' </summary>
    Sub Rerun_Cashwithdraw()
        Try
            Try
                ' This is set before anything else so that every error message below is prefixed
                ' with this report's name.
                GlobalVariable1.GFName = "Tally_CashWithdrawls"
                GlobalVariable1.STartProgressBar()
                Dim XmlResult As String = Nothing
                GlobalVariable1.RequestXML = Nothing
                Try
                    ' The shared RequestXML is filled before Response_TallyRequest is called,
                    ' which takes no arguments.
                    GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                    XmlResult = Nothing
                    XmlResult = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Every question mark is removed before parsing. If the reply is Nothing,
                        ' Replace throws, the empty Catch absorbs it, and the Nothing check below
                        ' ends the run.
                        XmlResult = XmlResult.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure in the request call ends the run here with a connection error,
                    ' before any grid or sheet work.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' This call sits outside the request Try, so it still runs when the call
                    ' inside that block threw.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' In VB, a String compared with Nothing is also equal to "", so an empty reply
                ' exits here too, without a message and without resetting ScreenUpdating.
                If XmlResult = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If
                Try
                    Dim xmlDoc As New XmlDocument()
                    Try
                        ' If the text does not parse, GetNewXMLFile receives the reply and the
                        ' document is loaded from the fixed test_Db.XML path under pfFolderPath.
                        ' If that load also fails, the outer Catch reports it.
                        xmlDoc.Load(New StringReader(XmlResult))
                    Catch ex As Exception
                        GetNewXMLFile(XmlResult)
                        xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The absolute path matches only a root element named ENVELOPE. Any other root
                    ' yields no nodes, so no rows are added and the empty-grid message follows.
                    Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                    For Each node As XmlNode In nodes
                        ' Particulars, amounts and voucher counts are read as three separate lists
                        ' of ENVELOPE's children. They are paired only by position, so the nth
                        ' amount belongs to the nth particular.
                        Dim nodeList_parameter As XmlNodeList = node.SelectNodes("TNETSACDBAUDITPARTICULARS")
                        Dim ParameterValue As String = Nothing
                        Dim ParameterArray As New ArrayList
                        For Each childnode As XmlNode In nodeList_parameter
                            Try
                                ParameterValue = childnode.InnerText
                                ParameterArray.Add(ParameterValue)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim nodeList_value As XmlNodeList = node.SelectNodes("TNETSACDBAUDITTOTALAMT")
                        Dim ValueValue As String = Nothing
                        Dim ValueArray As New ArrayList
                        For Each childnode As XmlNode In nodeList_value
                            Try
                                ValueValue = childnode.InnerText
                                ValueArray.Add(ValueValue)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim nodeList_Type As XmlNodeList = node.SelectNodes("TNETSACDBAUDITTOTALVCH")
                        Dim TypeValue As String = Nothing
                        Dim TypeArray As New ArrayList
                        For Each childnode As XmlNode In nodeList_Type
                            Try
                                TypeValue = childnode.InnerText
                                TypeArray.Add(TypeValue)
                            Catch ex As Exception
                            End Try
                        Next

                        ' The row count follows the particulars list. With 3 particulars and 2
                        ' amounts, Item(2) throws on the third row, the empty Catch leaves its
                        ' amount cell blank, and any extra amounts or counts are dropped.
                        For i As Integer = 0 To nodeList_parameter.Count - 1
                            ' This method never clears Dgv_Display, so rows already in the grid
                            ' stay and are exported together with the new ones.
                            Dgv_Display.Rows.Add()
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = (ParameterArray.Item(i))
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = (ValueArray.Item(i))
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = (TypeArray.Item(i))
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(GlobalVariable1.GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(GlobalVariable1.GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' GFName is also assigned at the start of the run, so the error messages above show this
            ' report's name. It is also the key for the sheet name and for the delete below.
            GlobalVariable1.GFName = "Tally_CashWithdrawls"
            ' If no rows exist, the user is told and the method returns before any worksheet is
            ' created.
            If Dgv_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(GlobalVariable1.GFName & ": No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Dim objsheet
            ' The new sheet is inserted after the active one and becomes the active sheet. Every
            ' later step addresses it only through ActiveSheet, so nothing may activate another
            ' sheet before formatting ends.
            objsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
            Dim ActiveSheet_name_temp As String = GlobalVariable1.GFName
            Try
                ' The sheet name is looked up with GFName as the key. If the lookup or the rename
                ' fails, Excel's default name stays.
                Dim WshSheetName As String = GlobalVariable1.ListOfSheetNames(ActiveSheet_name_temp)
                Globals.ThisAddIn.Application.ActiveSheet.Name = WshSheetName
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 takes the grid's column header text, one column per grid column.
            For i As Integer = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Headers are excluded from the copy because row 1 already holds them. The paste
                ' range therefore starts at A2 and ends at row RowCount+1, so 5 grid rows fill
                ' rows 2 to 6.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim ClipText As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(ClipText, TextDataFormat.UnicodeText)
                .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), misValue).Select()
                .Paste()
                ' Clearing the clipboard discards the copied grid text along with anything the
                ' user had placed there.
                Clipboard.Clear()
            End With
            ' The sheet reference is released, and the steps below fetch ActiveSheet again each
            ' time.
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Row 2 is selected before FreezePanes so that the split falls below row 1 and the
            ' header stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Each used column is checked after autofit. One wider than 80 is capped at 80 and set
            ' to wrap, so long particulars grow downward instead of sideways.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Columns B through E are right-aligned and A is left-aligned. B and C take the
                ' amount and voucher count cells written by the grid loop.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                ' Comma style gives the amount column thousands separators and two decimals.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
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
                ' These shared helpers act on the active sheet's headers and name. Their failures
                ' are ignored, so the sheet keeps the names set above.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Alerts are turned off so that the Delete below does not show Excel's confirmation
            ' prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' An empty A1 means nothing landed on the sheet. The sheet is then found by
                ' GFName, not by the active sheet's name, and if no sheet has that name the
                ' exception is swallowed and the sheet stays.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete()
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(GlobalVariable1.GFName & ": No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try
            ' The alert and screen settings are restored on the normal path, whether or not the
            ' sheet was deleted.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' The outermost handler catches failures in the export and formatting steps, which
            ' have no handler of their own. It restores both application settings before leaving.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(GlobalVariable1.GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try

    End Sub

End Class
