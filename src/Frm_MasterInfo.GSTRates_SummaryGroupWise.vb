' Fetches the GST rate setup as XML, rewrites the reply text so that stock-group and stock-item
' entries share one element name and carry empty placeholder siblings, then parses it into one
' list per element name. Those lists are zipped by position into Dgv_GSTRates rows. The grid is
' then pasted through the clipboard into a new worksheet under a header row taken from the grid's
' column headers, and the sheet is aligned, width-capped, frozen and filtered. State is shared
' through GlobalVariable1: RequestXML carries the request, GFName names the sheet, and a fixed
' file under pfFolderPath serves as a parse fallback and is deleted near the end. Each exit path,
' normal or failing, calls GlobalVariable1.EndProgressBar.
Imports System
Imports System.Text.RegularExpressions
Imports System.IO
Imports T_CAAT.GlobalVariable1
Imports System.Management
Imports System.Xml
Imports System.Windows.Forms
Imports Microsoft.Office.Interop


Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the grid from a fresh export on every call and appends one new worksheet per call.
    ''' It never returns data; all output goes to the grid and the workbook.
    ''' </summary>
    Sub GSTRates_SummaryGroupWise()
        Try
            ' The grid is unbound first because DataGridView.Rows.Clear throws on a data-bound
            ' grid. Each step is wrapped separately so a failure in one does not skip the other.
            Dgv_GSTRates.DataSource = Nothing
        Catch ex As Exception
        End Try
        Try
            Dgv_GSTRates.Rows.Clear()
        Catch ex As Exception

        End Try

        ' Screen updating and alerts stay off while the sheet is built. The catch blocks below
        ' turn screen updating back on before leaving.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try

            WINCER_PF.processThread.Show("Extracting GST Rates, Summary in Group-wise...Please Wait")
            Dim finalstr As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' Asks for the report named GST Rate Setup in XML format, with an inline report
                ' modification that sets IsGSTRateWise and ExplodeFlag to "No" before export.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST Rate Setup</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST Rate Setup"" ISMODIFY=""Yes""><ADD> SET: IsGSTRateWise :""No""</ADD><ADD> SET: ExplodeFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                finalstr = Nothing
                ' Response_TallyRequest takes no argument, so the request must already be in
                ' GlobalVariable1.RequestXML, which is set just above.
                finalstr = GlobalVariable1.Response_TallyRequest()

                Try
                    finalstr = finalstr.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failure while fetching the reply stops the whole method here, before the grid
                ' or the workbook is touched.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Try
                Dim subject As String = finalstr
                Dim regexObj1 As New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                Dim tag1 As String = regexObj1.Replace(subject, "</GSTMASTERSTKGRPDISPLAY><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>")
                finalstr = tag1
            Catch ex As Exception

            End Try


            Try
                Dim subject As String = finalstr
                ' Opening and closing group tags are renamed in two passes so that names from
                ' groups and from items are collected by the single GSTRATENAME query below.
                Dim regexObj1 As New Regex("<GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                Dim tag1 As String = regexObj1.Replace(subject, "<GSTRATENAME>")
                finalstr = tag1
            Catch ex As Exception

            End Try

            Try
                Dim subject As String = finalstr
                Dim regexObj1 As New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                Dim tag1 As String = regexObj1.Replace(subject, "</GSTRATENAME>")
                finalstr = tag1
            Catch ex As Exception

            End Try

            Try
                Dim subject As String = finalstr
                Dim regexObj1 As New Regex("</GSTITEMOFRATECOUNT>", RegexOptions.Compiled)
                Dim tag1 As String = regexObj1.Replace(subject, "</GSTITEMOFRATECOUNT><GSTAPPLFROM></GSTAPPLFROM><GSTHSNCODE></GSTHSNCODE><GSTTAXTYPE></GSTTAXTYPE><IGSTRATE></IGSTRATE><CGSTRATE></CGSTRATE><SGSTRATE></SGSTRATE><GSTADDITIONALCESS></GSTADDITIONALCESS>")
                finalstr = tag1
            Catch ex As Exception

            End Try

            Try
                Dim subject As String = finalstr
                ' Same pattern as for groups: insert the count placeholder after the closing item
                ' tag, then rename the item tags to GSTRATENAME, opening tag first.
                Dim regexObj1 As New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                Dim tag1 As String = regexObj1.Replace(subject, "</GSTMASTERITEMSRATE><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>")
                finalstr = tag1
            Catch ex As Exception

            End Try

            Try
                Dim subject As String = finalstr
                Dim regexObj1 As New Regex("<GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                Dim tag1 As String = regexObj1.Replace(subject, "<GSTRATENAME>")
                finalstr = tag1
            Catch ex As Exception

            End Try

            Try
                Dim subject As String = finalstr
                Dim regexObj1 As New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                Dim tag1 As String = regexObj1.Replace(subject, "</GSTRATENAME>")
                finalstr = tag1
            Catch ex As Exception

            End Try

            ' In Visual Basic, comparing a string to Nothing with = is also true for an empty
            ' string, so an empty reply stops here as well as a null one.
            If finalstr = Nothing Then GlobalVariable1.EndProgressBar() : Exit Sub


            Try
                Dim subject As String = finalstr
                ' Removes encoded line breaks and &quot; references, so quotes and line breaks
                ' inside names are lost.
                Dim regexObj As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim cleaned As String = regexObj.Replace(subject, "")
                finalstr = cleaned
            Catch ex As Exception
            End Try


            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is replaced
                ' with a space before parsing.
                finalstr = finalstr.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc As New System.Xml.XmlDocument
                Try
                    xmlDoc.Load(New StringReader(finalstr))
                Catch ex As Exception
                    GetNewXMLFile(finalstr)
                    xmlDoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim xmlNodeList As XmlNodeList
                ' The absolute path /ENVELOPE matches only the document element, so the loop below
                ' runs at most once, and not at all if the root has another name.
                xmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each xmlNoded As XmlNode In xmlNodeList

                    Dim xmlNodeLists As XmlNodeList
                    ' A relative name selects only direct children of ENVELOPE. Group and item
                    ' names, both renamed above, land in this one list in document order.
                    xmlNodeLists = xmlNoded.SelectNodes("GSTRATENAME")
                    Dim T1 As String = Nothing
                    Dim ArrSGST As New ArrayList
                    For Each xmlNodeLisd As XmlNode In xmlNodeLists
                        Try
                            T1 = xmlNodeLisd.InnerText
                            ArrSGST.Add(T1)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim T2 As String = Nothing
                    Dim T7 As String = Nothing
                    ' Each ArrayList holds one element type in document order. Values are paired
                    ' only by list position, never by which record they came from.
                    Dim ArrSGSTRATE As New ArrayList
                    Dim ArrSGSTRATET As New ArrayList
                    Try
                        Dim xmlNodeLists3 As XmlNodeList
                        ' Only group entries received this placeholder, so the list is empty
                        ' unless group tags were present in the reply.
                        xmlNodeLists3 = xmlNoded.SelectNodes("GSTITEMOFGRPRATECOUNT")

                        For Each xmlNodeLisf As XmlNode In xmlNodeLists3
                            Try
                                T7 = xmlNodeLisf.InnerText
                                ArrSGSTRATE.Add(T7)
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try


                    Dim xmlNodeLists1 As XmlNodeList
                    xmlNodeLists1 = xmlNoded.SelectNodes("GSTAPPLFROM")

                    Dim T3 As String = Nothing
                    Dim ArrSGSTF As New ArrayList
                    For Each xmlNodeLise As XmlNode In xmlNodeLists1
                        Try
                            T3 = xmlNodeLise.InnerText
                            ArrSGSTF.Add(T3)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xmlNodeLists4 As XmlNodeList
                    xmlNodeLists4 = xmlNoded.SelectNodes("GSTHSNCODE")

                    Dim T8 As String = Nothing
                    Dim ArrSGSTHSNCODE As New ArrayList
                    For Each xmlNodeLisg As XmlNode In xmlNodeLists4
                        Try
                            T8 = xmlNodeLisg.InnerText
                            ArrSGSTHSNCODE.Add(T8)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xmlNodeLists8 As XmlNodeList
                    xmlNodeLists8 = xmlNoded.SelectNodes("GSTTAXTYPE")

                    Dim T9 As String = Nothing
                    Dim ArrSGSTTAXTPE As New ArrayList
                    For Each xmlNodeLish As XmlNode In xmlNodeLists8
                        Try
                            T9 = xmlNodeLish.InnerText
                            ArrSGSTTAXTPE.Add(T9)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xmlNodeLists9 As XmlNodeList
                    xmlNodeLists9 = xmlNoded.SelectNodes("IGSTRATE")

                    Dim T10 As String = Nothing
                    Dim ArrIGSTRATE As New ArrayList
                    For Each xmlNodeLisi As XmlNode In xmlNodeLists9
                        Try
                            T10 = xmlNodeLisi.InnerText
                            ArrIGSTRATE.Add(T10)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xmlNodeLists2 As XmlNodeList
                    xmlNodeLists2 = xmlNoded.SelectNodes("CGSTRATE")

                    Dim T4 As String = Nothing
                    Dim ArrCGSTRATE As New ArrayList
                    For Each xmlNodeLisa As XmlNode In xmlNodeLists2
                        Try
                            T4 = xmlNodeLisa.InnerText
                            ArrCGSTRATE.Add(T4)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xmlNodeLists6 As XmlNodeList
                    xmlNodeLists6 = xmlNoded.SelectNodes("SGSTRATE")

                    Dim T5 As String = Nothing
                    Dim ArrSGSTRATE33 As New ArrayList
                    For Each xmlNodeLisb As XmlNode In xmlNodeLists6
                        Try
                            T5 = xmlNodeLisb.InnerText
                            ArrSGSTRATE33.Add(T5)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim xmlNodeLists7 As XmlNodeList
                    xmlNodeLists7 = xmlNoded.SelectNodes("GSTADDITIONALCESS")

                    Dim T6 As String = Nothing
                    Dim ArrGSTADDITIONALCESS As New ArrayList
                    For Each xmlNodeLisc As XmlNode In xmlNodeLists7
                        Try
                            T6 = xmlNodeLisc.InnerText
                            ArrGSTADDITIONALCESS.Add(T6)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Row count follows the number of GSTRATENAME elements. A shorter list throws
                    ' ArgumentOutOfRangeException for the missing index, and the catch leaves that
                    ' cell empty. Example: 3 names and 2 HSN codes give a third row with a blank
                    ' column 3.
                    For i As Integer = 0 To xmlNodeLists.Count - 1
                        Dgv_GSTRates.Rows.Add()
                        ' RowCount - 1 addresses the row just added by Rows.Add on the line above.
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(0).Value = ArrSGST(i) : Catch ex As Exception : End Try
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(1).Value = ArrSGSTRATE(i) : Catch ex As Exception : End Try
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(2).Value = ArrSGSTF(i) : Catch ex As Exception : End Try
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(3).Value = ArrSGSTHSNCODE(i) : Catch ex As Exception : End Try
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(4).Value = ArrSGSTTAXTPE(i) : Catch ex As Exception : End Try
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(5).Value = ArrIGSTRATE(i) : Catch ex As Exception : End Try
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(6).Value = ArrCGSTRATE(i) : Catch ex As Exception : End Try
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(7).Value = ArrSGSTRATE33(i) : Catch ex As Exception : End Try
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(8).Value = ArrGSTADDITIONALCESS(i) : Catch ex As Exception : End Try
                    Next


                Next
                ' GFName is set only after parsing succeeds, and both sheet-naming branches below
                ' read it.
                GlobalVariable1.GFName = "GSTRate_SummaryGroupwise"
            Catch exi As Exception
                ' A parse or grid failure exits before any worksheet is added, but screen updating
                ' is turned back on first.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(exi.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim templastCellName As String = Nothing
            ' An empty grid still produces a sheet, holding only a bold "No Record Found" in A1.
            If Dgv_GSTRates.RowCount = 0 Then
                ' Worksheets.Add with After set to the active sheet inserts the new sheet right
                ' after it and makes it active, so the ActiveSheet rename on the next lines
                ' applies to the new sheet.
                Dim newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim newShtName As String = GlobalVariable1.GFName
                Try
                    ' The rename fails and is ignored if a sheet with that name already exists;
                    ' the sheet then keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" + newShtName
                Catch ex As Exception
                End Try
                newSheet.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else


                Dim newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim newShtName As String = GlobalVariable1.GFName
                Try
                    ' Unlike the empty branch, the sheet name here goes through
                    ' GlobalVariable1.ListOfSheetNames before getting the "Mst_" prefix.
                    Dim NewNameS As String = GlobalVariable1.ListOfSheetNames(newShtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" + NewNameS
                Catch ex As Exception
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try

                For col As Integer = 0 To Dgv_GSTRates.Columns.Count - 1
                    ' Worksheet cells are 1-based and grid columns 0-based, hence col + 1. The
                    ' header fills row 1, so the data is pasted from row 2.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = Dgv_GSTRates.Columns.Item(col).HeaderText.ToString
                Next

                Dim s As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missing1 As Object = System.Reflection.Missing.Value
                Dim excelObj11 As Object = s
                excelObj11.Range("A1", missing1).EntireRow.Font.Bold = True

                ' Headers are excluded from the copy because row 1 already holds them. The copied
                ' text is tab-separated, so the paste splits it into cells.
                Dgv_GSTRates.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_GSTRates.SelectAll()
                ' If the clipboard content is not a string, TryCast yields Nothing, SetText
                ' throws, and the outer catch reports the error.
                Dim div As String = TryCast(Dgv_GSTRates.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(div, TextDataFormat.UnicodeText)
                ' Addition binds tighter than &, so RowCount + 1 is computed before joining.
                ' Example: 5 grid rows give a range ending on row 6, right after the header.
                excelObj11.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_GSTRates.ColumnCount) & (Dgv_GSTRates.RowCount) + 1, missing1).Select()
                excelObj11.Paste()
                ' The clipboard is cleared after pasting, so whatever the user had copied before
                ' this method ran is lost.
                Clipboard.Clear()

                excelObj11 = Nothing
                releaseObject1(s)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Freezing panes with row 2 selected keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Any column wider than 80 after autofit is capped at 80 and wrapped, so long
                ' names grow taller instead of wider.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True

                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:I2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' Header centering is applied last so it overrides the column alignments on row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
            Try
                If File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then

                    File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")

                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the contiguous block around it, that is, the header
                ' plus the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Any uncaught failure, including one while building the sheet, lands here. Screen
            ' updating and alerts are restored before the message is shown.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try
    End Sub
End Class
