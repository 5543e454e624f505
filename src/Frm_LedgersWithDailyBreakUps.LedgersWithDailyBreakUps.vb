' Builds an Excel worksheet that shows one ledger's daily break-up, using data from an XML export
' request. LedgersWithDailyBreakUps composes the request envelope from Selected_Item and, when
' chosen, a date range. It gets the reply through Response_TallyRequest, cleans and parses it, and
' fills DGV_ExtractMonthly with one row per period. The grid serves as staging: a new sheet is
' added and renamed, the grid's headers are written to it and its rows are pasted through the
' clipboard, and the sheet is then formatted. RequestXML, Selected_Item, GFName and pfFolderPath
' are shared with the rest of the class, and the fallback XML file under pfFolderPath is deleted
' once the sheet is done.
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.IO.Path
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Frm_LedgersWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in order: request, clean, parse into the grid, then write and format a
    ''' new sheet. Any failure in the connection or parsing stage shows a message and returns early,
    ''' and a later unhandled failure is caught by the outer handler.
    ''' </summary>
    Private Sub LedgersWithDailyBreakUps()
        ' Screen updating and alerts are turned off so that the many Select calls and sheet edits
        ' below do not redraw or prompt while the sheet is built.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim CellsFN As New ArrayList()
        ' The grid is cleared first because every row added below is addressed as RowCount - 1, so
        ' leftover rows from an earlier run would be mixed into the sheet.
        DGV_ExtractMonthly.Rows.Clear()
        Try
            STartProgressBar()
            Dim Response As String = Nothing
            'set url request, according to connection selected
            RequestXML = Nothing

            Dim GroupCompGateway As String = "YES"
            Dim GroupSumGateway As String = "YES"

            Try
                ' This gateway request sends no SVFROMDATE or SVTODATE, so the period is whatever
                ' the server applies by default. If neither radio button is checked, RequestXML
                ' stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    ' SecurityElement.Escape turns &, <, >, " and ' in the ledger name into
                    ' entities, so a name such as "A & B" does not break the envelope.
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWNETT>Yes</DSPSHOWNETT><DSPSHOWTRANS>Yes</DSPSHOWTRANS><DSPSHOWPERC>No</DSPSHOWPERC><SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are written as day/month/year without zero padding and wrapped in
                    ' literal quotes. For example, 5 April 2023 becomes "5/4/2023".
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWNETT>Yes</DSPSHOWNETT><DSPSHOWTRANS>Yes</DSPSHOWTRANS><DSPSHOWPERC>No</DSPSHOWPERC><SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If

                'get data from tally in xml response
                Response = Nothing
                ' RequestXML must already be assigned at this point, since the branches above are
                ' the only place it is set in this method.
                Response = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the reply, including any inside period
                    ' or amount text. If the reply is Nothing, Replace throws, the empty catch
                    ' swallows it, and the Nothing check further down ends the run.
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
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Try
                ' Invoke HttpReplace method from GlobalVariable1 class.
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic a string compared with Nothing also equals "", so an empty reply
            ' ends the method here just as a null one does.
            If Response = Nothing Then
                EndProgressBar()
                Return
            End If

            Try


                'XML.. Replacement...

                Dim input As String = Response
                ' The encoded CR/LF entities and &quot; are removed before parsing, so period and
                ' amount text reach the grid without line breaks or quotes.
                Dim rxLineBreak As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = rxLineBreak.Replace(input, "")

                Response = result

            Catch ex As Exception

            End Try

            Try
                Dim XMLDoc As New XmlDocument
                ' The reply is parsed from memory first. Only if that fails is GetNewXMLFile given
                ' the text, and the file it leaves at the fixed test_Db.XML path is loaded
                ' instead.
                Try
                    XMLDoc.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    XMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' The three lists filled below run in parallel. Index i of NameList, FromDateList
                ' and ToDateList is meant to describe the same period, and the grid loop pairs
                ' them by that index alone.
                Dim NameSet As XmlNodeList
                Dim Name As String = ""
                Dim NameList As New ArrayList
                Dim FromDateSet As XmlNodeList
                Dim FromDate As String = ""
                Dim FromDateList As New ArrayList
                Dim ToDateSet As XmlNodeList
                Dim ToDate As String = ""
                Dim ToDateList As New ArrayList
                Dim OpenBalSet As XmlNodeList
                Dim OpenBal As String = ""
                Dim OpenBalList As New ArrayList
                Dim CloseBalSet As XmlNodeList
                Dim CloseBal As String = ""
                Dim CloseBalList As New ArrayList

                Dim A As XmlNodeList
                ' The absolute path "/ENVELOPE" matches only a root element named ENVELOPE. Any
                ' other root yields an empty list, no grid rows, and the "No Records Found" sheet.
                A = XMLDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each node As XmlNode In A

                    ' The relative path matches only DSPPERIOD elements that are direct children
                    ' of the envelope, and their text becomes the first grid column.
                    NameSet = node.SelectNodes("DSPPERIOD")
                    For Each Node1 As XmlNode In NameSet
                        Try
                            Name = Node1.InnerText
                            NameList.Add(Name)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Despite its name, FromDateList collects the text of DSPNETTAMTA elements,
                    ' which are net transaction amounts, and empty texts are kept so that indexes
                    ' stay aligned with the periods.
                    FromDateSet = node.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each Node1 As XmlNode In FromDateSet
                        Try
                            FromDate = Node1.InnerText
                            FromDateList.Add(FromDate)
                            If FromDate = "" Then
                            Else
                                CellsFN.Add(FromDate)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' Likewise, ToDateList holds DSPCLAMTA texts, the closing amounts, including
                    ' empty entries.
                    ToDateSet = node.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each Node1 As XmlNode In ToDateSet
                        Try
                            ToDate = Node1.InnerText
                            ToDateList.Add(ToDate)
                            If ToDate = "" Then

                            Else
                                CellsFN.Add(ToDate)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Name1 As String = Nothing
                    Dim FromDate1 As String = Nothing

                    ' The row count follows the number of periods. If an amount list is shorter,
                    ' Item(i) throws ArgumentOutOfRangeException, the empty catch swallows it, and
                    ' that cell stays blank.
                    For i = 0 To NameSet.Count - 1
                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = NameList.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dim a1 As String = FromDateList.Item(i)
                            ' The sign picks the column: any "-" in the text sends the value, with
                            ' every "-" removed, to column 1; otherwise it goes to column 2. For
                            ' example, "-1500.00" lands in column 1 as "1500.00" and "2300.00"
                            ' lands in column 2. Those columns are later headed NettTrans_Debit
                            ' and NettTrans_Credit.
                            If a1.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = a1.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = a1
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            Dim b1 As String = ToDateList.Item(i)
                            ' Closing amounts are split the same way: negative texts go to column
                            ' 3 and the rest to column 4.
                            If b1.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(3).Value = b1.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(4).Value = b1
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Instruction to show Msg
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try

            Dim WSname As String = Nothing
            'display Xml data in worksheet
            GFName = "LedgersWithDailyBreakUps"

            ' With no rows, the method deletes the XML file and returns here, skipping the
            ' formatting further down.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()

                'Adds a new sheet where ever required
                Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName__1 As String = Selected_Item

                ' In Excel (Visual Basic for Applications), the "Worksheet Name" character limit is 31. 
                'If SheetName__1 contains more than 31 characters the code below will take only the first 25.
                Try
                    SheetName__1 = REMOVEALPHANUMERIC(SheetName__1)

                    If SheetName__1.Length > 31 Then
                        SheetName__1 = SheetName__1.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName__1
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName__1
                    End If
                Catch ex As Exception
                    ' If renaming fails, for example because the name already exists, the current
                    ' second (0 to 59) is appended, giving a name like "Cash_42".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName__1 & "_" & Now.Second
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                'bold potion selectedcell

                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                ' The fallback file is removed on this early-return path too, because the shared
                ' deletion further down is never reached from here.
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Try
                    If (System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                        System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
                Return
            Else
                'Adds a new sheet where ever required
                Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName__1 As String = Selected_Item

                ' In Excel (Visual Basic for Applications), the "Worksheet Name" character limit is 31. 
                'If SheetName__1 contains more than 31 characters the code below will take only the first 25.
                Try
                    SheetName__1 = REMOVEALPHANUMERIC(SheetName__1)

                    If SheetName__1.Length > 31 Then
                        SheetName__1 = SheetName__1.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName__1
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName__1
                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName__1 & "_" & Now.Second
                End Try
                WSname = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Grid column indexes start at 0 and Excel cells start at 1, so grid column 0's
                ' header goes to A1, column 1's header to B1, and so on.
                For colcount = 0 To DGV_ExtractMonthly.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colcount + 1) = DGV_ExtractMonthly.Columns(colcount).HeaderText.ToString
                Next
                Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With ws
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Copy to clipboard and then paste. 
                    DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_ExtractMonthly.SelectAll()
                    Dim result As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(result, TextDataFormat.UnicodeText)
                    ' The target spans row 2 to RowCount + 1 and ends at the column that
                    ' ConvertToLetter gives for the grid's column count. With 5 columns and 10
                    ' rows this is A2:E11.
                    .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                    .Paste()
                    ' The clipboard is cleared after the paste, so whatever the user had copied
                    ' before is gone.
                    Clipboard.Clear()
                End With
                ' releaseObject1 receives the worksheet reference only after the With block has
                ' finished using it.
                releaseObject1(ws)

                ' Change sheet color 
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                'autofit 

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                'aligning the content of the selected range to left, just in case it is not.

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                ' Left alignment is applied to the whole used range first, and the amount columns
                ' and header row are realigned afterwards.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                'freeze panes 
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected before freezing panes, so the freeze sits below the header row
                ' and row 1 stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                'vertical allignment of row 1

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow().VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

                'horizontalallignmnet of row 1

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow().HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                'bold that row 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow().font.bold = True

                'auto fit after allignment and bold
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                'colum width to 80

                Dim col As Object
                ' After autofit, any column wider than 80 is capped at 80 and its text is wrapped,
                ' so long period or ledger text grows downward instead of sideways.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
                Next col
                Try
                    ' Columns B through E hold the four amount columns from grid cells 1 to 4.
                    ' They get right alignment and the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select

                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    ' Right-aligning the whole B:E columns also moved headers B1:E1, so row 1 is
                    ' centred again here.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try
            End If

            EndProgressBar()
            'Deleting XML file...
            Try
                ' The fallback file from the parse step is deleted once the sheet is built,
                ' whether or not it was created in this run.
                If (System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' Only B1 and C1 are renamed. D1 and E1 keep the header text copied from the grid.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' Cells whose whole content is "#DIV/0!" are emptied across the entire sheet, and
                ' partial matches are left alone.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                ' If A2, B2, A3 and B3 are all empty, the rows carried no period or debit text.
                ' The whole sheet is then cleared and shows "No Records Found". Because of And,
                ' every one of the four cells must be empty for this to happen.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then
                    ' A1:XFD1048576 is the full grid of a modern Excel sheet, so ClearContents
                    ' leaves no stray values behind.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                ' AutoFilter is applied from A1, which filters the block of data around the header
                ' row.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        EndProgressBar()
    End Sub
End Class
