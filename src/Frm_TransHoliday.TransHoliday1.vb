' Fetches holiday-transaction records for one April-to-March period through an XML export request,
' fills Dgv_Display with them, then copies the grid into a newly added Excel worksheet and formats
' it. TransHoliday1 works in one pass. It checks the date pickers and builds the request in
' GlobalVariable1.RequestXML. It then loads the response into an XmlDocument and collects each
' field into its own ArrayList. Those lists are joined by position into grid rows. Unless the run
' is a rerun, it is logged. Finally the grid goes to the sheet through the clipboard. Nearly every
' step has its own Try, so one failing cell, lookup or format call is skipped and the rest still
' runs.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Management
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml

Partial Public Class Frm_TransHoliday
    Inherits System.Windows.Forms.Form

    Public Sub TransHoliday1()

        ' Screen updating stays off while the sheet is built, so Excel does not redraw after every
        ' write, select and delete that follows.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' The pickers are compared by date only, so equal days pass. A start later than the end
        ' shows a notice and leaves before any request is sent.
        Try
            '=================CHECK START AND END DATE======================'
            If (Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date) Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        'creating xml for tally'
        Try
            Dim ResponseFromTally As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Dim dyear As String = Nothing
            ' The request period comes from TransHolStartYear, not from the pickers checked above.
            ' dyear is the following year, so a start year Y gives 01-Apr-Y through 31-Mar-(Y+1).
            ' The sum is numeric and is stored as text.
            dyear = (TransHolStartYear + 1)
            Try
                ' The doubled quotes inside the literal produce real quote marks around each date
                ' in the SET statements. EXPLODEFLAG and the XML export format are passed as
                ' static variables of the request.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA HolidayVchAudit</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><ADD> SET: SVFROMDATE :""01-Apr-" & TransHolStartYear & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & dyear & """</ADD></STATICVARIABLES></DESC></BODY></ENVELOPE>"
                ' gReSecFld keeps the request text. A field of that name is copied into
                ' ALgReSecFld when the run is logged below.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                ResponseFromTally = Nothing
                ' Response_TallyRequest takes no argument, and RequestXML is filled just above.
                ' That assignment has to come before this call.
                ResponseFromTally = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every ampersand is dropped so that a bare & in the data cannot break
                    ' parsing, except where it starts &amp;, &lt;, &gt;, &quot; or &apos;, so "A
                    ' &amp; B" stays intact. If the response is Nothing, the exception is
                    ' swallowed and the check below handles it.
                    ResponseFromTally = System.Text.RegularExpressions.Regex.Replace(ResponseFromTally, "&(?!(?:amp|lt|gt|quot|apos);)", "")
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only a failure while building the request or calling Response_TallyRequest
                ' reaches here, because the cleanup and HttpReplace steps catch their own errors.
                ' The progress bar is closed, the message shown and screen updating restored.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' HttpReplace runs here even if the call inside the block above threw. Errors from
                ' it are ignored both times.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' With VB string comparison, = Nothing is also true for an empty string. So both a
            ' missing and an empty response end the run quietly, with no message and no sheet.
            If ResponseFromTally = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try

                Dim xmlDoc As XmlDocument = New XmlDocument()
                ' With no resolver, loading does not fetch external DTDs or entities named in the
                ' response.
                xmlDoc.XmlResolver = Nothing

                '' load the Xml document from the response content'
                Try
                    ' The cleaned text is parsed straight from memory. A file on disk is used only
                    ' when this parse fails.
                    xmlDoc.Load(New StringReader(ResponseFromTally))
                Catch ex As Exception
                    ' If the in-memory text will not parse, GetNewXMLFile builds a file and that
                    ' file is loaded instead. If this load fails too, the catch near the end of
                    ' the block reports the error and ends the run.
                    GetNewXMLFile(ResponseFromTally)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim TellyAPI As XmlNodeList
                ' An absolute path on the document selects the root element only when it is named
                ' ENVELOPE. The outer loop then runs once. Any other root gives zero nodes and so
                ' no rows, without an error.
                TellyAPI = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPVCHDATE_Data As String = Nothing
                ' Each field has a scratch string and an ArrayList filled in document order. Rows
                ' are later built by matching positions, so the nth entry of every list is taken
                ' as the same record.
                Dim DSPVCHDATE__ArrData As New ArrayList
                Dim DSPHOLIDAYVCHDAY_Data As String = Nothing
                Dim DSPHOLIDAYVCHDAY_ArrData As New ArrayList
                Dim DSPHOLIDAYVCHREASON_Data As String = Nothing
                Dim DSPHOLIDAYVCHREASON_ArrData As New ArrayList
                Dim TNETSAHOLIDAYVCHPARTICULARS_Data As String = Nothing
                Dim TNETSAHOLIDAYVCHPARTICULARS_ArrData As New ArrayList
                Dim TNETSAVCHMANUALSAMPLING_Data As String = Nothing
                Dim TNETSAVCHMANUALSAMPLING_ArrData As New ArrayList
                Dim DSPVCHTYPE_Data As String = Nothing
                Dim DSPVCHTYPE_ArrData As New ArrayList
                Dim DSPVCHNUMBER_Data As String = Nothing
                Dim DSPVCHNUMBER_ArrData As New ArrayList
                Dim TNETSAHOLIDAYVCHAMOUNT_Data As String = Nothing
                Dim TNETSAHOLIDAYVCHAMOUNT__ArrData As New ArrayList
                Dim TNETSAVCHAUDITSTATUS_Data As String = Nothing
                Dim TNETSAVCHAUDITSTATUS_ArrData As New ArrayList
                Dim TNETSAVCHAUDITNOTE_Data As String = Nothing
                Dim TNETSAVCHAUDITNOTE__ArrData As New ArrayList
                Dim DSPVCHEXPLACCOUNT_Data As String = Nothing
                Dim DSPVCHEXPLACCOUNT__ArrData As New ArrayList
                Dim DSPVCHEXPLDRAMTEXCELEXPORT_Data As String = Nothing
                Dim DSPVCHEXPLDRAMTEXCELEXPORT__ArrLData As New ArrayList
                Dim DSPVCHEXPLCRAMTEXCELEXPORT_Data As String = Nothing
                Dim DSPVCHEXPLCRAMTEXCELEXPORT__ArrLData As New ArrayList

                For Each myData As XmlNode In TellyAPI
                    ' Only direct children named DSPVCHDATE match here. Their count alone decides
                    ' how many grid rows are added further down.
                    Dim EmpDetails As XmlNodeList = myData.SelectNodes("DSPVCHDATE")


                    ' An element with empty text still adds an empty string. This keeps the
                    ' positions in this list in step with the other lists.
                    For Each empDet As XmlNode In EmpDetails
                        Try
                            DSPVCHDATE_Data = empDet.InnerText
                            DSPVCHDATE__ArrData.Add(DSPVCHDATE_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim EmpDetails2 As XmlNodeList = myData.SelectNodes("DSPHOLIDAYVCHDAY")

                    For Each empDet2 As XmlNode In EmpDetails2
                        Try
                            DSPHOLIDAYVCHDAY_Data = empDet2.InnerText
                            DSPHOLIDAYVCHDAY_ArrData.Add(DSPHOLIDAYVCHDAY_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim EmpDetails3 As XmlNodeList = myData.SelectNodes("DSPHOLIDAYVCHREASON")

                    For Each empDet3 As XmlNode In EmpDetails3
                        Try
                            DSPHOLIDAYVCHREASON_Data = empDet3.InnerText
                            DSPHOLIDAYVCHREASON_ArrData.Add(DSPHOLIDAYVCHREASON_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim EmpDetails4 As XmlNodeList = myData.SelectNodes("TNETSAHOLIDAYVCHPARTICULARS")

                    For Each empDet4 As XmlNode In EmpDetails4
                        Try
                            TNETSAHOLIDAYVCHPARTICULARS_Data = empDet4.InnerText
                            TNETSAHOLIDAYVCHPARTICULARS_ArrData.Add(TNETSAHOLIDAYVCHPARTICULARS_Data)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim EmpDetails5 As XmlNodeList = myData.SelectNodes("TNETSAVCHMANUALSAMPLING")

                    For Each empDet5 As XmlNode In EmpDetails5
                        Try
                            TNETSAVCHMANUALSAMPLING_Data = empDet5.InnerText
                            TNETSAVCHMANUALSAMPLING_ArrData.Add(TNETSAVCHMANUALSAMPLING_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim EmpDetails6 As XmlNodeList = myData.SelectNodes("DSPVCHTYPE")

                    For Each empDet6 As XmlNode In EmpDetails6
                        Try
                            DSPVCHTYPE_Data = empDet6.InnerText
                            DSPVCHTYPE_ArrData.Add(DSPVCHTYPE_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim EmpDetails7 As XmlNodeList = myData.SelectNodes("DSPVCHNUMBER")

                    For Each empDet7 As XmlNode In EmpDetails7
                        Try
                            DSPVCHNUMBER_Data = empDet7.InnerText
                            DSPVCHNUMBER_ArrData.Add(DSPVCHNUMBER_Data)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim EmpDetails8 As XmlNodeList = myData.SelectNodes("TNETSAHOLIDAYVCHAMOUNT")

                    For Each empDet8 As XmlNode In EmpDetails8
                        Try
                            TNETSAHOLIDAYVCHAMOUNT_Data = empDet8.InnerText
                            TNETSAHOLIDAYVCHAMOUNT__ArrData.Add(TNETSAHOLIDAYVCHAMOUNT_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim EmpDetails9 As XmlNodeList = myData.SelectNodes("TNETSAVCHAUDITSTATUS")

                    For Each empDet9 As XmlNode In EmpDetails9
                        Try
                            TNETSAVCHAUDITSTATUS_Data = empDet9.InnerText
                            TNETSAVCHAUDITSTATUS_ArrData.Add(TNETSAVCHAUDITSTATUS_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim EmpDetails10 As XmlNodeList = myData.SelectNodes("TNETSAVCHAUDITNOTE")

                    For Each empDet10 As XmlNode In EmpDetails10
                        Try
                            TNETSAVCHAUDITNOTE_Data = empDet10.InnerText
                            TNETSAVCHAUDITNOTE__ArrData.Add(TNETSAVCHAUDITNOTE_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim EmpDetails11 As XmlNodeList = myData.SelectNodes("DSPVCHEXPLACCOUNT")

                    For Each empDet11 As XmlNode In EmpDetails11
                        Try
                            DSPVCHEXPLACCOUNT_Data = empDet11.InnerText
                            DSPVCHEXPLACCOUNT__ArrData.Add(DSPVCHEXPLACCOUNT_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The debit and credit export values sit one level deeper, under
                    ' DSPVCHEXPLVALUE. Every other field is a direct child of ENVELOPE.
                    Dim EmpDetails12 As XmlNodeList = myData.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLDRAMTEXCELEXPORT")

                    For Each empDet12 As XmlNode In EmpDetails12
                        Try
                            DSPVCHEXPLDRAMTEXCELEXPORT_Data = empDet12.InnerText
                            DSPVCHEXPLDRAMTEXCELEXPORT__ArrLData.Add(DSPVCHEXPLDRAMTEXCELEXPORT_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim EmpDetails13 As XmlNodeList = myData.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLCRAMTEXCELEXPORT")

                    For Each empDet13 As XmlNode In EmpDetails13
                        Try
                            DSPVCHEXPLCRAMTEXCELEXPORT_Data = empDet13.InnerText
                            DSPVCHEXPLCRAMTEXCELEXPORT__ArrLData.Add(DSPVCHEXPLCRAMTEXCELEXPORT_Data)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim x As Integer
                    ' The loop bound comes from the date list only. If another list is shorter,
                    ' indexing past its end throws, and that cell's Try leaves it blank. For
                    ' example, three dates and two reasons give three rows with an empty reason in
                    ' the third. Entries beyond the date count in longer lists are not shown.
                    For x = 0 To EmpDetails.Count - 1

                        ' Each pass appends one row and then writes to the last row, RowCount - 1,
                        ' so cells always land on the row just added.
                        Dgv_Display.Rows.Add()

                        Try
                            ' Grid columns 0 to 13 are filled in this fixed order. The sheet's
                            ' header-based deletions and the column-letter formatting later on
                            ' depend on this layout.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = DSPVCHDATE__ArrData(x)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = DSPHOLIDAYVCHDAY_ArrData(x)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = DSPHOLIDAYVCHREASON_ArrData(x)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = TNETSAHOLIDAYVCHPARTICULARS_ArrData(x)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = TNETSAVCHMANUALSAMPLING_ArrData(x)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = DSPVCHTYPE_ArrData(x)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = DSPVCHNUMBER_ArrData(x)
                        Catch ex As Exception

                        End Try

                        Try
                            ' The amount is routed by sign. Text containing a minus goes to column
                            ' 7 and anything else to column 8. For example, -250.00 fills column
                            ' 7, and 250.00 fills column 8 with column 7 left empty.
                            If TNETSAHOLIDAYVCHAMOUNT__ArrData(x).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = TNETSAHOLIDAYVCHAMOUNT__ArrData(x)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = TNETSAHOLIDAYVCHAMOUNT__ArrData(x)
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = TNETSAVCHAUDITSTATUS_ArrData(x)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(10).Value = TNETSAVCHAUDITNOTE__ArrData(x)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(11).Value = DSPVCHEXPLACCOUNT__ArrData(x)

                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(12).Value = DSPVCHEXPLDRAMTEXCELEXPORT__ArrLData(x)

                        Catch ex As Exception
                        End Try



                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(13).Value = DSPVCHEXPLCRAMTEXCELEXPORT__ArrLData(x)
                        Catch ex As Exception

                        End Try


                    Next

                Next

            Catch ex As Exception
                ' A failed load, including the fallback file, or any other parse error stops the
                ' run here after the progress bar closes. No worksheet is added.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Transactions on Holidays: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' GFName is the function name copied into ALgReActualFuncName for the activity log
            ' entry.
            GFName = "Trans_Holiday_Custom"
            Try
                ' A rerun skips logging entirely. Only a first run records the company, function
                ' name, request fields and active workbook details before TCAAT_AddTo_Table(1) is
                ' called.
                If TCAAT_Rerun_Status = "Yes" Then


                Else
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ALgReActualFuncName = GFName

                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ' These names are read before the results sheet is added. They therefore
                        ' describe the workbook and sheet that were active when the run began.
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try

                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try
                    GlobalVariable1.TCAAT_AddTo_Table(1)

                End If
            Catch ex As Exception

            End Try
            ''------------------------------------------
            If Dgv_Display.RowCount = 0 Then
                ' Even with no rows a new sheet is added after the active one. It ends up holding
                ' only a bold No Records Found in A1.
                Dim newWorkSheet As Object
                newWorkSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim NameofSheets As String = GlobalVariable1.GFName
                Dim _TempName As String
                Try
                    ' ListOfSheetNames maps GFName to the sheet name. If that lookup or the rename
                    ' throws, the catch skips the message and Exit Sub, and the shared formatting
                    ' after the If still runs.
                    _TempName = GlobalVariable1.ListOfSheetNames(NameofSheets)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = _TempName

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit


                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    ' A successful empty result leaves here, so none of the column formatting
                    ' below touches the message sheet.
                    Exit Sub
                Catch ex As Exception

                End Try
            Else

                ''-----Data from dataGrid to excel 

                Dim newWorksheet1 As Object

                ' Worksheets.Add with only the After argument places the new sheet directly after
                ' the active one and makes it active. That is why every later write goes through
                ' ActiveSheet.
                newWorksheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim NameofSheets1 As String = GlobalVariable1.GFName
                Dim _TempName1 As String
                Try
                    _TempName1 = GlobalVariable1.ListOfSheetNames(NameofSheets1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = _TempName1

                Catch ex As Exception

                End Try


                Dim i1 As Integer

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                '       Export Col Name of DGV to Excel 
                For i1 = 0 To Dgv_Display.Columns.Count - 1
                    ' Headers are written one cell at a time into row 1. Sheet column n+1 holds
                    ' grid column n.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1) = Dgv_Display.Columns.Item(i1).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value

                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True


                    ' Header text is left out of the copied block because row 1 already has it.
                    ' The paste therefore starts at A2.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText


                    Dgv_Display.SelectAll()
                    ' GetClipboardContent gives the selected cells as tab-separated rows. Only the
                    ' Unicode text form is put on the system clipboard, which Excel splits into
                    ' cells on paste. Whatever the user had on the clipboard is replaced, and it
                    ' is cleared afterwards.
                    Dim s As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(s, TextDataFormat.UnicodeText)
                    'paste data here from clipboard
                    .Range(("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1), misValue).Select()
                    ' The target runs from A2 to the letter ConvertToLetter returns for the column
                    ' count, ending at row RowCount + 1 because of the header. For example, five
                    ' grid rows end on sheet row 6.
                    .Paste()
                    'clear clipboard
                    Clipboard.Clear()
                End With

                'release com objects to fully kill excel process from running in the background
                releaseObject1(xlWorkSheet)


                ''' Tab Color & Auto fit column
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' Autofit runs before the width cap below, so the 80 limit is checked against
                ' widths that fit the pasted data.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft


                ''Freeze Row
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' With row 2 selected, FreezePanes fixes everything above it, so the header row
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Autofit runs again after row 1 is centred and bolded, so the bold header text is
                ' included in the column widths.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Any used column wider than 80 after autofit is capped at 80 and wrapped, so long
                ' text grows the row height instead of the width. i is an Object, so the
                ' arithmetic and Cells calls are late-bound.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If


            ''----adding here below---
            Try
                ' Cells in row 2 are selected only to reach whole columns: B:F and I:K are
                ' left-aligned, and G and L:M are right-aligned. These letters are positions
                ' before the header-based deletions below, which shift later columns left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select()

                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("I2:K2").Select()

                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("L2:M2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Columns are scanned from 50 down to 1, so deleting one does not move columns
                ' still waiting to be checked. Headers equal to Sampling, Account, Dr Export or Cr
                ' Export are removed, and Transaction Value gets the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                For i As Integer = 50 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Sampling" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Account" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Dr Export" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cr Export" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Transaction Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Next
            Catch ex As Exception

            End Try
            Try
                ' Column G is taken after the deletions. Every minus sign in it is removed
                ' wherever it appears in a cell, so the negative amounts routed earlier show
                ' without their sign.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                    :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception

            End Try

            Try
                ' G and H are right-aligned again after the deletions, since columns may have
                ' moved since the alignment pass above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' The filter is added on the region around A1, giving the header row drop-downs
                ' over the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                ' Both calls run after the deletions, so they see the final set of headers and the
                ' final sheet.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Columns("G:I").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Try
                ' If the first five cells of row 2 are all empty, the sheet is treated as empty.
                ' An empty cell compares equal to Nothing here, and And evaluates every test.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' This range is the full worksheet grid. Everything is cleared before the
                    ' single message is written to A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try

            '' cell<1,1>
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' On the normal path, alerts are switched off and screen updating is left off as the
            ' run ends.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
        Catch ex As Exception
            ' Any uncaught error from the request, logging, sheet or formatting steps ends here.
            ' The progress bar is closed, the message shown and screen updating restored.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Transactions on Holidays: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        End Try


    End Sub

End Class
