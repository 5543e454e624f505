' Pulls ledger contact details from an external accounting data source and writes them to a new,
' formatted Excel worksheet. EmailID builds an XML export request, gets the reply through
' Response_TallyRequest, and parses it into parallel lists of account name, contact person,
' mobile, contact and email. It loads those lists row by row into Dgv_Display, copies the grid to
' the new sheet through the clipboard, and formats the sheet. The request variant, sheet name and
' activity-log entry all depend on the shared value gReintFld, which must be "Active" or "Custom"
' before EmailID runs.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.ComponentModel

Imports Mixpanel

Imports System.Data.OleDb
Imports System.Threading.Thread
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.Excel.XlPattern
Public Class Frm_EmailID
    ''' <summary>
    ''' Start year of the financial period used only by the "Custom" request; it is text but must
    ''' hold a number, because EmailID adds 1 to it.
    ''' </summary>
    Public FAStartYear As String = Nothing

    ''' <summary>
    ''' Presets the pickers to an April-to-March period. A month before July (for example, month 5)
    ''' keeps Year as the current year, so the range runs from 1 April of last year to 31 March of
    ''' this year. From July on (for example, month 9), Year becomes next year, so the range starts
    ''' this April.
    ''' </summary>
    Private Sub Frm_EmailID_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim Year As Integer
            If (DateTime.Today.Month < 7) Then
                Year = DateTime.Today.Year
            Else
                Year = DateTime.Today.Year + 1
            End If
            Dim StartDateTime As DateTime = New DateTime((Year - 1), 4, 1)
            Dim EndDateTime As DateTime = New DateTime(Year, 3, 31)
            Dtp_StartDate.Value = StartDateTime
            Dtp_EndDate.Value = EndDateTime
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maps only two-digit month strings from "01" to "12" to short names. Any other input, such as
    ''' "1" or "13", is returned unchanged by the final Return.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception
        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Fallback for replies that fail to parse. It rewrites the reply to a fixed file without the
    ''' UDF lines, and EmailID then loads that file. Any failure here is swallowed, so the caller's
    ''' later load of the file is what surfaces the error.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            ' The old file is removed first, so a failed write cannot leave the previous run's
            ' data to be loaded.
            Try
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' vbCrLf is listed first so a CR LF pair splits once instead of leaving an empty line
            ' between CR and LF.
            Dim str As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lines As New List(Of String)(str)

            ' Walking backwards keeps RemoveAt from shifting lines that have not been checked yet.
            ' A whole line is dropped if it holds a UDF tag, including any other markup on that
            ' line.
            For i = (lines.Count - 1) To 0 Step -1
                If (lines(i).Contains("<UDF:") Or lines(i).Contains("</UDF:")) Then
                    lines.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", lines)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Releases the worksheet's COM reference and then forces a garbage collection, which Finally
    ''' runs even when the release throws. Setting obj to Nothing clears only this ByVal parameter,
    ''' not the caller's variable.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Screen updating is turned off for the whole run; each exit path below turns it back on.
    ''' </summary>
    Public Sub EmailID()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the dates are compared, so a start later than the end stops the run before any
            ' request is sent.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            Dim XmlResult As String = Nothing
            RequestXML = Nothing
            Try
                ' The "Active" request carries no date range. The "Custom" request adds SVFROMDATE
                ' and SVTODATE built from FAStartYear. Any other value of gReintFld leaves
                ' RequestXML as Nothing, and it is still sent.
                If gReintFld = "Active" Then
                    RequestXML = "<ENVELOPE>" & _
                                "<HEADER>" & _
                                "<VERSION>1</VERSION>" & _
                                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                "<TYPE>Data</TYPE>" & _
                                "<ID>Ledger Email Validation</ID>" & _
                                "</HEADER>" & _
                                "<BODY>" & _
                                "<DESC>" & _
                                "<STATICVARIABLES>" & _
                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                "</STATICVARIABLES>" & _
                                "<TDL>" & _
                                "<TDLMESSAGE>" & _
                                "<REPORT NAME=""Ledger Email Validation"" ISMODIFY=""Yes"">" & _
                                "</REPORT>" & _
                                "</TDLMESSAGE>" & _
                                "</TDL>" & _
                                "</DESC>" & _
                                "</BODY>" & _
                                "</ENVELOPE>"
                ElseIf gReintFld = "Custom" Then
                    Dim EndYear As String
                    EndYear = Nothing
                    ' String plus integer converts FAStartYear to a number before adding, so a
                    ' start year N gives EndYear N+1 as text, and the period runs from 1 April N
                    ' to 31 March N+1.
                    EndYear = FAStartYear + 1
                    RequestXML = "<ENVELOPE>" & _
                                "<HEADER>" & _
                                "<VERSION>1</VERSION>" & _
                                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                "<TYPE>Data</TYPE>" & _
                                "<ID>Ledger Email Validation</ID>" & _
                                "</HEADER>" & _
                                "<BODY>" & _
                                "<DESC>" & _
                                "<STATICVARIABLES>" & _
                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                "</STATICVARIABLES>" & _
                                "<TDL>" & _
                                "<TDLMESSAGE>" & _
                                "<REPORT NAME=""Ledger Email Validation"" ISMODIFY=""Yes"">" & _
                                "<ADD> SET: SVFROMDATE :""01-Apr-" & FAStartYear & """</ADD>" & _
                                "<ADD> SET: SVTODATE :""31-Mar-" & EndYear & """</ADD>" & _
                                "</REPORT>" & _
                                "</TDLMESSAGE>" & _
                                "</TDL>" & _
                                "</DESC>" & _
                                "</BODY>" & _
                                "</ENVELOPE>"
                End If

                ' The request text is kept in gReSecFld so it can be copied into the activity log
                ' later as ALgReSecFld.
                gReSecFld = RequestXML

                XmlResult = Nothing
                XmlResult = Response_TallyRequest()
                Try
                    ' Every question mark is stripped from the reply before parsing. If the reply
                    ' is Nothing, Replace throws, the error is swallowed, and the Nothing check
                    ' below ends the run.
                    XmlResult = XmlResult.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Only a failure in building or sending the request lands here; errors from
                ' Replace and HttpReplace are caught inside.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' No reply means no sheet is created and nothing is written to the activity log.
            If XmlResult = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Try
                Dim xmlDetailsDoc As New XmlDocument()
                ' With no resolver, the parser does not fetch external DTDs or entities that the
                ' reply refers to.
                xmlDetailsDoc.XmlResolver = Nothing
                Try
                    xmlDetailsDoc.Load(New System.IO.StringReader(XmlResult))
                Catch ex As Exception
                    ' A first parse failure triggers one retry from a file with the UDF lines
                    ' removed. If that load also fails, the outer catch ends the progress bar and
                    ' the run goes on with an empty grid.
                    GetNewXMLFile(XmlResult)
                    xmlDetailsDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The reply is a flat run of sibling elements under ENVELOPE. The i-th
                ' ACCTYPENAME, DSPLEDCONTACTPERSON, DSPLEDMOBILE, DSPLEDCONTACT and DSPLEDEMAIL
                ' together describe one ledger, so the five lists must stay in step by index.
                Dim nodeListLed As XmlNodeList = xmlDetailsDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim AcctName As String = Nothing
                Dim AcctNameColl As ArrayList = New ArrayList
                Dim ContactPerson As String = Nothing
                Dim ContactPersonColl As ArrayList = New ArrayList
                Dim ContactMobile As String = Nothing
                Dim ContactMobileColl As ArrayList = New ArrayList
                Dim Contact As String = Nothing
                Dim ContactColl As ArrayList = New ArrayList
                Dim EmailIDValue As String = Nothing
                Dim EmailIDColl As ArrayList = New ArrayList
                For Each root As XmlNode In nodeListLed
                    Dim AccName As XmlNodeList = root.SelectNodes("ACCTYPENAME")
                    For Each node4 As XmlNode In AccName
                        Try
                            AcctName = node4.InnerText
                            AcctNameColl.Add(AcctName)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim ConPerson As XmlNodeList = root.SelectNodes("DSPLEDCONTACTPERSON")
                    For Each node4 As XmlNode In ConPerson
                        Try
                            ContactPerson = node4.InnerText
                            ContactPersonColl.Add(ContactPerson)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim ConMobile As XmlNodeList = root.SelectNodes("DSPLEDMOBILE")
                    For Each node4 As XmlNode In ConMobile
                        Try
                            ContactMobile = node4.InnerText
                            ContactMobileColl.Add(ContactMobile)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim con As XmlNodeList = root.SelectNodes("DSPLEDCONTACT")
                    For Each node4 As XmlNode In con
                        Try
                            Contact = node4.InnerText
                            ContactColl.Add(Contact)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Blank addresses are kept too, so EmailIDColl stays aligned with the name
                    ' list.
                    Dim eml As XmlNodeList = root.SelectNodes("DSPLEDEMAIL")
                    For Each node4 As XmlNode In eml
                        Try
                            EmailIDValue = node4.InnerText
                            EmailIDColl.Add(EmailIDValue)

                        Catch ex As Exception
                        End Try
                    Next

                    ' If every email value is blank, the grid is left empty, and the run later
                    ' produces the "No Records Found" path.
                    If EmailIDColl.Count = 0 OrElse String.Concat(EmailIDColl.ToArray()) = "" Then
                        If gReintFld = "Active" Then
                            GFName = "Email_IDs"
                        ElseIf gReintFld = "Custom" Then
                            GFName = "Email_IDs_Custom"
                        End If
                        Exit For
                    End If


                    ' The account-name count sets the row count. If another list is shorter, its
                    ' index throws, the error is caught, and that cell stays empty. For example, 4
                    ' names and 3 emails leave the fourth row's email blank.
                    For i = 0 To AccName.Count - 1

                        Dgv_Display.Rows.Add()
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = AcctNameColl(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ContactPersonColl(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ContactMobileColl(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ContactColl(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = EmailIDColl(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
            End Try

            ' GFName is set again here because the early Exit For above is the only other place it
            ' is assigned. It names both the sheet and the activity-log function.
            If gReintFld = "Active" Then
                GFName = "Email_IDs"
            ElseIf gReintFld = "Custom" Then
                GFName = "Email_IDs_Custom"
            End If
            Try
                ' The activity-log row is added only on a normal run, not when TCAAT_Rerun_Status
                ' is "Yes". It records the active workbook and sheet from before the new sheet is
                ' added.
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try
                    ALgReActualFuncName = GFName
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
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try

            If Dgv_Display.RowCount > 0 Then
                ' The second argument of Worksheets.Add is After, so the new sheet goes to the
                ' right of the current one. Excel makes it active, and every later ActiveSheet
                ' call refers to it.
                Dim ws1 As Worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ListName As String = GFName
                Try
                    ' The sheet takes the name that ListOfSheetNames returns for GFName. If
                    ' renaming fails, Excel's default name is kept.
                    Dim FinalName As String = ListOfSheetNames(ListName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FinalName
                Catch ex As Exception
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' Row 1 takes the grid's column header texts, so the paste below must omit headers
                ' and start at row 2.
                For i = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)) = Dgv_Display.Columns(i).HeaderText.ToString
                Next
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").EntireRow.Font.Bold = True
                End With

                ' Selecting every cell and reading the clipboard content as Unicode text gives
                ' tab-separated rows that Excel splits into cells when pasted.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim dataObj As DataObject = Dgv_Display.GetClipboardContent()
                Dim copy As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(copy, TextDataFormat.UnicodeText)

                With Globals.ThisAddIn.Application.ActiveSheet
                    ' The target runs from A2 to the row RowCount + 1; for example, 3 grid rows
                    ' end at row 4. Clipboard.Clear then drops the copied data.
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                    .Paste()
                    Clipboard.Clear()
                End With

                ' The local COM reference is released here; the remaining formatting goes through
                ' ActiveSheet.
                releaseObject1(ws1)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Selecting row 2 before FreezePanes keeps the header row fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


                Dim colIndex As Object
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                    .Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    .Entirerow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .EntireRow.font.bold = True
                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' After autofit, any column wider than 80 is capped at 80 and wrapped, so long
                ' email or contact text does not stretch the sheet.
                For colIndex = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).select()
                Next

            Else
                ' Even with no rows, a sheet is created and named, so the "No Records Found"
                ' message has somewhere to go. If the add after the active sheet fails, a plain
                ' Add places it at Excel's default position.
                Dim ws1 As Worksheet
                Try
                    ws1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    ws1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try
                Dim ListName As String = GFName
                Try
                    Dim FinalName As String = ListOfSheetNames(ListName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FinalName
                Catch ex As Exception
                End Try

            End If

            Try
                ' Columns A–B and E are left-aligned; C–D are right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' If the first five cells of row 2 are all empty, no data was pasted. The
                    ' whole grid, up to the last cell XFD1048576, is cleared and replaced with a
                    ' single message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit()
                    End If
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                    ' Each assignment overwrites the one before, so only "0" stays on column C,
                    ' which holds the mobile values.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.0"
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            ' Alerts are turned off so that deleting a sheet below does not ask for confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' When A1 compares equal to VariantType.Empty, the sheet named GFName is deleted,
                ' the user is told there are no records, and the run stops.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    EndProgressBar()
                    MessageBox.Show("Email IDs: No Records Found", "eCAAT", MessageBoxButtons.OK)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()

            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Email IDs: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Closing the form leaves Excel state unchanged, because EmailID has not run.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    End Sub
End Class
