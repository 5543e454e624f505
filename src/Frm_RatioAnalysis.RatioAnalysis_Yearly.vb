' Fetches the yearly Ratio Analysis report from Tally through its XML export interface and writes
' it to a new worksheet in the active Excel workbook. RatioAnalysis_Yearly builds the request for
' the financial year that starts on 1 April of the year in Txt_StartYear and gets the reply
' through GlobalVariable1. It cleans and parses the reply, and stops with a message if Tally
' reports no company or returns nothing. Each ratio name and value is loaded into DGV_Display,
' with optional Dr/Cr sign handling and conversion of ratio values to percentages. The grid is
' then pasted onto the new sheet through the clipboard and formatted, and an activity-log entry is
' recorded unless TCAAT_Rerun_Status is "Yes".
Imports System.Xml
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_RatioAnalysis
    Inherits System.Windows.Forms.Form

    '====================================================================================================
    Public Sub RatioAnalysis_Yearly()
        ' Screen updating and alerts stay off for the whole run; both are switched back on
        ' before every exit.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Any exception that the inner handlers do not catch lands in the final Catch, which shows
        ' the message and restores Excel settings but does not close the form.
        Try
            GlobalVariable1.STartProgressBar()
            Dim xmlString As String = Nothing
            Dim rdoc1 As XmlDocument
            Dim xnods As XmlNodeList
            Dim errLineValue As String
            GlobalVariable1.RequestXML = Nothing
            Dim Startyear, Endyear As String
            Startyear = Nothing
            Endyear = Nothing
            Startyear = Txt_StartYear.Text
            ' Startyear + 1 is numeric addition because VB converts the string, so "2014" gives
            ' "2015". A start year that is not a number throws here and is reported by the outer
            ' Catch. The two values bound one April-to-March financial year.
            Endyear = Startyear + 1
            '=======================================================================================================================
            Try

                ' The request asks Tally to export the Ratio Analysis report as XML for
                ' 1-Apr-Startyear to 31-Mar-Endyear. It is stored in GlobalVariable1.RequestXML
                ' before Response_TallyRequest is called, so that assignment must come first.
                GlobalVariable1.RequestXML = "<ENVELOPE>" +
          "<HEADER>" +
          "<VERSION>1</VERSION>" +
          "<TALLYREQUEST>Export</TALLYREQUEST>" +
          "<TYPE>Data</TYPE>" +
          "<ID>Ratio Analysis</ID>" +
          "</HEADER>" +
          "<BODY>" +
          "<DESC>" +
          "<STATICVARIABLES>" +
          "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
          "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">1-Apr-" & Startyear & "</SVFROMDATE>" +
          "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">31-Mar-" & Endyear & "</SVTODATE>" +
          "</STATICVARIABLES>" +
          "<TDL>" +
          "<TDLMESSAGE>" +
          "<REPORT NAME=" & Chr(34) & "Ratio Analysis" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" +
           "</REPORT>" +
          "</TDLMESSAGE>" +
          "</TDL>" +
          "</DESC>" +
          "</BODY>" +
          "</ENVELOPE>"
                Try
                    ' The request text is also kept in gReSecFld, which the activity-log step
                    ' later copies into ALgReSecFld.
                    gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception
                End Try
                xmlString = Nothing
                xmlString = GlobalVariable1.Response_TallyRequest()


                Try
                    ' Each cleanup step sits in its own Try. If the reply is Nothing, Replace
                    ' throws, the error is ignored here, and the Nothing check below handles that
                    ' case.
                    xmlString = xmlString.Replace("?", "")  'Question mark Replace
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                Try
                    xmlString = xmlString.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Try
                    rdoc1 = New XmlDocument()
                    Try
                        ' If the reply does not parse from memory, GetNewXMLFile is given the text
                        ' and the document is loaded from test_Db.XML under pfFolderPath instead.
                        ' That file is deleted near the end of a successful run.
                        rdoc1.Load(New StringReader(xmlString))
                    Catch ex As Exception
                        GetNewXMLFile(xmlString)
                        rdoc1.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try


                    xnods = rdoc1.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA")
                    errLineValue = ""
                    ' Only the LINEERROR of the last DATA node that has one survives the loop. A
                    ' node without LINEERROR makes SelectSingleNode return Nothing, InnerText
                    ' throws inside the inner Try, and the previous value is kept.
                    For Each xn As XmlNode In xnods
                        Try
                            errLineValue = xn.SelectSingleNode("LINEERROR").InnerText


                        Catch ex As Exception

                        End Try
                        '=======================================================================================

                    Next
                    ' A Tally "Could not find Company" error closes the form and exits before any
                    ' grid or sheet work starts.
                    If errLineValue.Contains("Could not find Company") Then
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
                ' In VB, comparing a String to Nothing with = is also true for an empty string, so
                ' an empty reply takes this exit too.
                If xmlString = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If
            Catch ex As Exception
                ' Any other failure in the request stage ends the run with the exception text.
                ' Unlike the two checks above, this exit leaves the form open.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            '===============================================================================
            If xmlString = Nothing Then GlobalVariable1.EndProgressBar() : Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True : Exit Sub
            '==============================================================================================================================
            Try
                ' Encoded carriage returns and line feeds are stripped before the second parse so
                ' values come through as single-line text. The combined pair is removed first,
                ' then any lone entities.
                xmlString = xmlString.Replace("&#13;&#10;", "")  'Carriage Function
            Catch ex As Exception
            End Try
            Try
                xmlString = xmlString.Replace("&#13;", "")  'Carriage Function
            Catch ex As Exception
            End Try


            Try
                xmlString = xmlString.Replace("&#10;", "")  'Carriage Function
            Catch ex As Exception
            End Try


            Try
                xmlString = xmlString.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            '='====================     
            Try
                ' The cleaned text is parsed a second time into a new document, separate from
                ' rdoc1, using the same file fallback.
                Dim rDoc As New XmlDocument()
                Try
                    rDoc.Load(New StringReader(xmlString))
                Catch ex As Exception
                    GetNewXMLFile(xmlString)
                    rDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim ds As New DataSet
                ' The DataSet is read from the parsed document. Row i
                ' of the first table is the ratio name and row i of the second table is its value.
                ' The second table must have at least as many rows, or the loop throws and the run
                ' ends in the Catch below.
                ds.ReadXml(New XmlNodeReader(rDoc))
                Dim tbl As New DataTable
                ' tbl only sets the loop count. Names and values are read straight from
                ' ds.Tables(0) and ds.Tables(1).
                tbl = ds.Tables(0)
                Dim s As String
                ' One grid row is added per name. Inside the loop, RowCount - 1 always addresses
                ' the row just added, with the name in column 0 and the value in column 1.
                For i As Integer = 0 To tbl.Rows.Count - 1
                    DGV_Display.Rows.Add()
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i)(0)

                    '==========================================================
                    If Chk_DrCr_Opt_Symbol.Checked Then

                        ' With the Dr/Cr option on, the value is handled as text. A "Dr" or "Cr"
                        ' marker is passed through REMOVENUMERIC_Retain, and a minus sign is added
                        ' for Dr when Rb_minusdebit is chosen or for Cr when Rb_minuscredit is
                        ' chosen. The opposite choice leaves the value unsigned.
                        s = ds.Tables(1).Rows(i)(0)
                        '========================================================
                        If s.Contains("Dr") Then
                            s = REMOVENUMERIC_Retain(s)
                            If Rb_minusdebit.Checked Then
                                s = "-" + s
                            ElseIf Rb_minuscredit.Checked Then
                                s = s
                            End If


                        ElseIf s.Contains("Cr") Then
                            s = REMOVENUMERIC_Retain(s)

                            If Rb_minuscredit.Checked Then
                                s = "-" + s
                            ElseIf Rb_minusdebit.Checked Then
                                s = s
                            End If
                        ElseIf s = Nothing Then
                            s = ""
                        Else
                            ' Values with neither marker only pass through REMOVENUMERIC_Retain
                            ' and get no sign.
                            s = REMOVENUMERIC_Retain(s)
                        End If

                        ' A value with a colon is a ratio. The part before the colon is written
                        ' with two decimals and its dot removed, a leading zero dropped and "%"
                        ' appended, so "0.45:1" becomes "45%", "0.5:1" becomes "50%" and "1.25:1"
                        ' becomes "125%". That part must start with a digit; an empty part or a
                        ' non-numeric first character throws.
                        If s.Contains(":") Then

                            Dim b() As String = s.Split(":")
                            Dim Strn As String
                            Strn = b(0).ToString
                            ' Replacing the trimmed text inside Strn swaps in the two-decimal form
                            ' while keeping any surrounding spaces. Val reads the leading number,
                            ' so "0.45" stays "0.45" and then becomes "045" once the dot is
                            ' removed.
                            Strn = Strn.Replace(Strn.Trim, Val(Strn).ToString("0.00", Globalization.CultureInfo.InvariantCulture)).Replace(".", "")
                            Dim ABC As String
                            ABC = Strn.Substring(0, 1)
                            ' ABC = 0 compares the first character as a number. Only one zero is
                            ' dropped, so "0.05:1" becomes "005" and then "05%", while "12.3:1"
                            ' becomes "1230%".
                            If ABC = 0 Then
                                Strn = Strn.Remove(0, 1)
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Strn + "%"

                            Else
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Strn + "%"
                            End If

                        Else

                            ' Values without a colon are written as the string left after the
                            ' Dr/Cr handling.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = s

                        End If
                    Else
                        Dim st As String
                        ' With the option off, the raw value skips the Dr/Cr handling and only the
                        ' colon-to-percent conversion applies, giving the same results as the
                        ' worked examples above.
                        st = ds.Tables(1).Rows(i)(0)


                        '------- Added On 4-Dec-2014 ------------------

                        If st.Contains(":") Then

                            Dim b() As String = st.Split(":")
                            Dim Strn As String
                            Strn = b(0).ToString
                            Strn = Strn.Replace(Strn.Trim, Val(Strn).ToString("0.00", Globalization.CultureInfo.InvariantCulture)).Replace(".", "")
                            Dim ABC As String
                            ABC = Strn.Substring(0, 1)
                            If ABC = 0 Then
                                Strn = Strn.Remove(0, 1)
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Strn + "%"

                            Else
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Strn + "%"
                            End If

                        Else

                            ' Non-ratio values are written as the original table cell object
                            ' rather than the string copy held in st.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i)(0)

                        End If


                        '-----------End Added On 4-Dec-2014---------------
                    End If
                Next
                '=================================================
                '===================================================================
                GFName = "RA_Yearly"
                Try
                    ' Logging is skipped when TCAAT_Rerun_Status is "Yes". Otherwise the company
                    ' name, workbook name, sheet name and full path are captured, each in its own
                    ' Try so a failure only leaves that field unchanged. TCAAT_AddTo_Table(1) then
                    ' records the entry with "Ratios". All of this happens before the new sheet is
                    ' added, so the captured names are those of the sheet that was active then.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        'Activity Log Add From Here
                        ALgReActualFuncName = GlobalVariable1.GFName
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception
                        End Try

                        ALgReintFld = "Ratios"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try
                'Activity Log Exit From Here
            Catch ex As Exception
                ' A failure while parsing or filling the grid ends the run here with the form left
                ' open. This includes a short second table and the colon cases noted above.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            '=========================================================
            '================================================= 
            If DGV_Display.RowCount = 0 Then
                ' An empty grid means the report produced no rows, so no sheet is added and the
                ' form stays open.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            '============================================================================
            Dim ShtName As Object
            ' Worksheets.Add with the active sheet as its After argument inserts the new sheet
            ' right after it and makes it active. Every later ActiveSheet call therefore targets
            ' the new sheet.
            ShtName = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SS As String
            SS = GFName
            Try
                ' The sheet is named "Vch_" plus what ListOfSheetNames returns for GFName. If that
                ' call or the rename fails, the sheet keeps its default name.
                Dim ShtName_VarConverted As String = ListOfSheetNames(SS)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & ShtName_VarConverted
            Catch
            End Try
            '==========================================    
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim sh As Integer


            '------------Extract the data 
            For sh = 0 To DGV_Display.Columns.Count - 1
                ' Row 1 gets the grid's column header texts, one per column, so the data must
                ' start at row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, sh + 1) = DGV_Display.Columns(sh).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid data reaches Excel through the clipboard. With headers excluded,
                ' SelectAll and GetClipboardContent give tab-separated Unicode text that is pasted
                ' as one block. This replaces, and then clears, whatever the user had on the
                ' clipboard.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim mss As String
                mss = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(mss, TextDataFormat.UnicodeText)
                ' The target range ends at row RowCount + 1 because row 1 holds the headers. For
                ' two columns and ten rows it runs from A2 to B11, with the last column letter
                ' taken from ConvertToLetter.
                .Range("A2" & ":" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            Call releaseObject1(xlWorkSheet)
            With Globals.ThisAddIn.Application.ActiveSheet
                .Tab.ColorIndex = 33
                .columns.autofit
                .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, which
                ' keeps the header row in view.
                .Rows(2).Select
                '=======================================  
                .Application.ActiveWindow.FreezePanes = True
                '===================================
                .cells(1, 1).select
                With .Cells(1, 1).Entirerow
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                End With
                With .Cells(1, 1).EntireRow.font
                    .bold = True
                End With
                .columns.autofit
            End With
            ' Any used column whose autofit width is over 80 is capped at 80 and set to wrap text,
            ' so long ratio names break over lines instead of widening the sheet.
            For k As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select
            Next
            FreezeHeaderRow()
            Try

                ' Column A, which holds names, is left-aligned and column B, which holds values,
                ' is right-aligned. The selection then returns to A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try

                ' The header row is centred again after the column-wide alignments above, which
                ' would otherwise override it.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()


            Try
                ' The fallback file used by the parse-failure paths is deleted if it exists. Any
                ' error during deletion is ignored.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then

                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                ' Application.Range refers to the active sheet, so the AutoFilter buttons land on
                ' the new sheet's header row.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            '================================================




            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()

            Catch ex As Exception
            End Try
            Try
                '===========================================
                If Chk_DrCr_Opt_Symbol.Checked = True Then
                    ' With the Dr/Cr option on, the Comma style is applied to B2:B13, which covers
                    ' only the value cells of the first twelve data rows.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B13").Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' On success the form closes first, and Excel screen updating and alerts are restored
            ' afterwards.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' This Catch handles errors outside the inner handlers, such as a non-numeric start
            ' year or a failure while building or formatting the sheet. The form stays open.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()

        End Try

    End Sub

    '======================================================================================


End Class
