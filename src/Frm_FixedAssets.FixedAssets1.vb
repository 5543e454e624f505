' Builds a fixed asset sheet in the active workbook for the period from 01-Apr of FAStartYear to
' 31-Mar of the next year. It sends an XML export request through GlobalVariable1 and cleans the
' returned text. It parses the TNETSA elements into parallel lists and lays them out as rows in
' Dgv_Display. It then copies the grid into a new worksheet through the clipboard. Much of the
' state is shared through GlobalVariable1 (request text, sheet name, activity log fields), and
' ScreenUpdating stays off until one of the exit paths turns it back on.
Imports System.IO
Imports System.Xml.XPath
Imports System.Xml
Imports System.Math
Imports System.Data.SqlClient
Imports WINCER_PF.CommonFunctions
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

Partial Public Class Frm_FixedAssets
    Inherits System.Windows.Forms.Form

    Public Sub FixedAssets1()
        ' Screen updating is turned off for the whole run, and each Exit Sub shown below sets it
        ' back to True first.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date part is compared, so a start and end on the same day pass; an error
            ' here is swallowed and the run continues.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            Dim tResponse As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Dim iYear As String = Nothing

            ' iYear is the year after FAStartYear: if FAStartYear is N, the request covers
            ' 01-Apr-N to 31-Mar-(N+1).
            iYear = FAStartYear + 1
            Try
                ' The report is requested by name with ISMODIFY so the two ADD lines override its
                ' from and to dates; both dates are placed inside Chr(34) quotes in the TDL.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNETSA FixedAssetsRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "TNETSA FixedAssetsRegister" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & FAStartYear & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & iYear & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ' gReSecFld keeps the request text so the activity log can record it later as
                ' ALgReSecFld.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                tResponse = Nothing
                ' Any exception from the request lands in the catch below, which shows a
                ' connection error and ends the run; the Replace and HttpReplace failures after it
                ' are swallowed instead.
                tResponse = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" character is stripped from the response before parsing; if the
                    ' response is Nothing, Replace throws and the swallowed error leaves it as
                    ' Nothing.
                    tResponse = tResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic a String compared = Nothing is also true for "", so an empty
            ' response ends the run here as well.
            If tResponse = Nothing Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: No response received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Try
                Dim str As String = tResponse
                ' Removes encoded line breaks and &quot; entities so cell text has no embedded
                ' CR/LF or quote entities.
                Dim regexSpaces As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                ' Only the listed entity sequences are removed; other entities stay in the text
                ' and are decoded by the XML parser.
                Dim output As String = regexSpaces.Replace(str, "")

                tResponse = output

            Catch ex As Exception

            End Try
            Try
                Dim xmlDoc As New XmlDocument
                Try
                    ' The response is parsed straight from memory first; if that throws,
                    ' GetNewXMLFile is handed the response and the document is then read from
                    ' test_Db.XML under pfFolderPath, and a failure there reaches the outer parse
                    ' catch.
                    xmlDoc.Load(New IO.StringReader(tResponse))
                Catch ex As Exception
                    GetNewXMLFile(tResponse)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' "/ENVELOPE" is an absolute path, so it matches only a root element of that name;
                ' the loop runs once or not at all, and a different root leaves the grid
                ' unchanged.
                Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim Name As String = Nothing
                ' Each ArrayList collects one column's values in document order, and the lists are
                ' only matched up later by position.
                Dim Name1 As New ArrayList
                Dim fardays As String = Nothing
                Dim fardays1 As New ArrayList
                Dim fardays2 As String = Nothing
                Dim fardays21 As New ArrayList
                Dim op As String = Nothing
                Dim op1 As New ArrayList
                Dim add As String = Nothing
                Dim add1 As New ArrayList
                Dim de As String = Nothing
                Dim de1 As New ArrayList
                Dim bal As String = Nothing
                Dim bal1 As New ArrayList
                For Each node As XmlNode In nodes


                    ' The number of TNETSAVCHDISPNAME nodes sets how many rows are added.
                    Dim dep As XmlNodeList = node.SelectNodes("TNETSAVCHNAME/TNETSAVCHDISPNAME")
                    For Each nodee As XmlNode In dep
                        Try
                            Name = nodee.InnerText

                            Name1.Add(Name)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim add2 As XmlNodeList = node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS1")
                    For Each nodeb As XmlNode In add2
                        Try
                            fardays = nodeb.InnerText

                            fardays1.Add(fardays)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim add21 As XmlNodeList = node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS2")
                    For Each nodeb1 As XmlNode In add21
                        Try
                            fardays2 = nodeb1.InnerText

                            fardays21.Add(fardays2)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim add6 As XmlNodeList = node.SelectNodes("TNETSAFAROPBAL")
                    For Each node6 As XmlNode In add6
                        Try
                            op = node6.InnerText

                            op1.Add(op)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim add7 As XmlNodeList = node.SelectNodes("TNETSAFARADDITIONS")
                    For Each node7 As XmlNode In add7

                        Try
                            add = node7.InnerText

                            add1.Add(add)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim add9 As XmlNodeList = node.SelectNodes("TNETSAFARDEPRN")
                    For Each node9 As XmlNode In add9
                        Try
                            de = node9.InnerText

                            de1.Add(de)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim add10 As XmlNodeList = node.SelectNodes("TNETSAFARCLBAL")
                    For Each node10 As XmlNode In add10
                        Try
                            bal = node10.InnerText

                            bal1.Add(bal)


                        Catch ex As Exception

                        End Try
                    Next


                    ' Rows are appended to whatever the grid already holds. Row jj takes element
                    ' jj of each list, so the values line up only if every list is in the same
                    ' order as the names. A list with fewer entries throws on the index, the catch
                    ' leaves that cell empty, and the rest of the row is still filled.
                    For jj As Integer = 0 To dep.Count - 1
                        Dgv_Display.Rows.Add()
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = Name1(jj)

                        Catch ex As Exception

                        End Try

                        Try


                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = fardays1(jj)

                        Catch ex As Exception

                        End Try
                        Try


                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = fardays21(jj)

                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = op1(jj)

                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = add1(jj)


                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = de1(jj)

                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = bal1(jj)

                        Catch ex As Exception

                        End Try

                    Next
                Next
            Catch ex As Exception
                ' On a parse failure the error is reported and the run ends without a sheet.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' GFName is the base for the new sheet's name, the activity log function name and the
            ' sheet deleted by name near the end.
            GlobalVariable1.GFName = "FixedAssets_Custom"
            Try
                ' A rerun writes no activity log entry; otherwise the company, workbook, sheet and
                ' request are copied into the ALg and ActivityLog fields before
                ' TCAAT_AddTo_Table(1) is called.
                If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then

                Else
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception

                    End Try
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
                    Try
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
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try
            ' With no rows, a new sheet is still added after the active one, named by
            ' ListOfSheetNames and labelled "No Records Found". If anything in the Try throws, the
            ' catch swallows it and the run carries on to the formatting steps below, without this
            ' Exit Sub.
            If Dgv_Display.RowCount = 0 Then
                Dim currentwb As Object
                ' Worksheets.Add with after:= makes the new sheet the active one, and every
                ' ActiveSheet reference below relies on that.
                currentwb = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(after:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim rname As String = GlobalVariable1.GFName
                Dim rsheets1 As String
                Try
                    rsheets1 = GlobalVariable1.ListOfSheetNames(rname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = rsheets1
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.font.bold = True
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                Catch ex As Exception
                End Try
            Else
                Dim currentwb As Object
                currentwb = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(after:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim rname As String = GlobalVariable1.GFName
                Dim rsheets1 As String
                Try
                    rsheets1 = GlobalVariable1.ListOfSheetNames(rname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = rsheets1
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 gets the grid's header texts, so the paste below must start at row 2.
                For jk As Integer = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, jk + 1) = Dgv_Display.Columns(jk).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim xlSheet As Object = xlWorkSheet
                xlSheet.Range("A1", misValue).EntireRow.Font.Bold = True
                ' Header text is left out of the clipboard copy because row 1 already holds it;
                ' SelectAll makes GetClipboardContent cover every cell.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim clpbrd As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The grid's tab-separated text replaces whatever was on the user's clipboard, and
                ' Clipboard.Clear afterwards leaves it empty.
                Clipboard.SetText(clpbrd, TextDataFormat.UnicodeText)
                ' The target range runs from A2 to the column letter ConvertToLetter gives for
                ' ColumnCount and row RowCount + 1, one below the grid's last row because of the
                ' header row. For example, 10 grid rows end at row 11.
                xlSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & CStr(Dgv_Display.RowCount + 1), misValue).Select()
                xlSheet.Paste()
                Clipboard.Clear()
                xlSheet = Nothing

                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected before FreezePanes, so the header row stays fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Columns that autofit wider than 80 are capped at 80 and switched to wrap text,
                ' so long names grow taller instead of wider.
                For jk As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, jk + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, jk + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, jk + 1).select()
                Next

            End If
            Try
                ' A:B are the name and first days column and align left. C:G align right.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' The Comma number style applies to columns D:G, the four value columns from
                ' TNETSAFAROPBAL to TNETSAFARCLBAL; column C keeps its format.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:G").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select
                ' AutoFilter on A1 adds filter buttons across the header row of the contiguous
                ' data block.
                Globals.ThisAddIn.Application.Selection.AutoFilter

            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' If A2 through E2 are all empty after the paste, the whole sheet is cleared and
                ' only "No Records Found" is left in A1.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' DisplayAlerts is off so the Delete below runs without a confirmation prompt; it is
            ' turned back on at the end.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try

                ' The sheet deleted is the one named GFName, looked up by that name in Worksheets
                ' and not through ActiveSheet.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete()
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Fixed Asset Analysis: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            ' The normal path ends the progress bar and restores alerts and screen updating.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Errors not caught further in are reported here; DisplayAlerts is not reset on this
            ' path.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Fixed Asset Analysis: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

End Class
