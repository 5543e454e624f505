' Runs the bill-wise transactions form inside an Excel add-in and reads voucher data from Tally
' through XML requests. AllLedger sends a voucher-type statistics export request and cleans the
' response text. It then parses the AUDITSTATNAME entries and, when the selected-vouchers option
' is on, fills the voucher-type checklist with them. When the raw response will not parse,
' GetNewXMLFile writes a filtered copy to disk for AllLedger to load. FillFromAbove works on the
' active worksheet: it finds four known header columns and copies each value down into the blank
' cells beneath it. AllLedger turns Excel's ScreenUpdating and DisplayAlerts off at its start and
' restores both before each of its exits; cmdCancel also restores them.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Criteria text box that Btn_Clear empties.
    ''' </summary>
    Friend WithEvents Txt_In_Criteria As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Me.Close does not end this handler, so the two Excel settings are still restored after the
    ''' form closes, and Excel redraws and shows prompts again.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' A missing or unreadable help file raises here and the error is swallowed, so the
            ' button then does nothing visible.
            System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "BillWiseTransactions.html")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_criteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_criteria.Click
        ' Shown modally; this handler reads nothing back from the criteria form.
        Dim objFrm_DayBookCrt As New Frm_DayBookcriteria
        objFrm_DayBookCrt.ShowDialog()
    End Sub

    Private Sub Btn_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Clear.Click
        Txt_In_Criteria.Text = ""
    End Sub

    Private Sub Chk_Trans_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Trans_SelectAll.Click
        Try
            If Me.Chk_Trans_SelectAll.Checked = True Then
                SelectAll(Me.Chk_VoucherType)
            Else
                UnSelectAll(Me.Chk_VoucherType)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs both when the button is checked and when it is unchecked, because a radio button raises
    ''' CheckedChanged when it loses its check too. Either way the checklist is emptied and refilled
    ''' through SpecificVchTypeIn_InputTab.
    ''' </summary>
    Private Sub Rb_SelectedVch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_SelectedVch.CheckedChanged
        If Rb_SelectedVch.Checked = True Then
            Chk_VoucherType.Visible = True
            Chk_Trans_SelectAll.Visible = True

        ElseIf Rb_SelectedVch.Checked = False Then
            Chk_VoucherType.Visible = False
            Chk_Trans_SelectAll.Visible = False
        End If

        Try
            Chk_VoucherType.Items.Clear()
            SpecificVchTypeIn_InputTab()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AllLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try

            Dim ResponseXML As String
            ResponseXML = Nothing
            ' RequestXML is not declared in this method; it gets the request text before
            ' Response_TallyRequest is called, and that call takes no arguments.
            RequestXML = Nothing

            STartProgressBar()

            Try
                ' Asks Tally to export the VchType Statistics report as XML; the parser further
                ' down reads AUDITSTATNAME elements directly under ENVELOPE as voucher type names.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ResponseXML = Nothing
                ResponseXML = Response_TallyRequest()

                Try
                    ' Every question mark is stripped, including any inside names. If the response
                    ' is Nothing the call throws and is ignored, so the response stays Nothing for
                    ' the check below.
                    ResponseXML = ResponseXML.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only a failure in building or sending the request reaches here, because each
                ' cleanup step inside has its own handler.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, comparing a string with = Nothing is also true for an empty string,
            ' so an empty response ends the run here too, with settings restored and no message.
            If ResponseXML = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim stringtoclean = ResponseXML
                ' Encoded line breaks and &quot; are removed before parsing, so names lose
                ' embedded breaks and double quotes.
                Dim acpattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim acmyRegex As Regex = New Regex(acpattern, RegexOptions.Compiled)
                Dim acclearedString As String = acmyRegex.Replace(stringtoclean, "")
                ResponseXML = acclearedString
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that the XML loader rejects, so it becomes a
                ' space.
                ResponseXML = ResponseXML.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim doc As New XmlDocument()
                Try
                    ' If the text fails to parse, GetNewXMLFile writes a copy without UDF lines
                    ' and that file is loaded instead. A failure of this second load goes to the
                    ' outer handler and is shown in a message box.
                    doc.Load(New StringReader(ResponseXML))
                Catch ex As Exception
                    GetNewXMLFile(ResponseXML)
                    doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' /ENVELOPE matches only the root element, so the outer loop runs at most once and
                ' reads only AUDITSTATNAME children of that root.
                Dim ListNodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim AliasName As String = Nothing
                Dim Ledgerlist As New ArrayList
                Dim sVoucherType As String = Nothing
                Dim lstTaxVoucherType As New ArrayList

                For Each node As XmlNode In ListNodes
                    Dim i As Integer = 0
                    For Each dbalnode As XmlNode In node.SelectNodes("AUDITSTATNAME")
                        Try
                            AliasName = dbalnode.InnerText

                            Ledgerlist.Add(AliasName)
                        Catch ex As Exception

                        End Try
                    Next

                    If Rb_SelectedVch.Checked Then
                        For i = 0 To node.SelectNodes("AUDITSTATNAME").Count - 1
                            Try
                                ' LCase of a literal is that same lowercase text, so only an entry
                                ' spelled "payroll" in lowercase is changed to "Payroll" before it
                                ' is shown.
                                If Ledgerlist(i) = LCase("payroll") Then
                                    Ledgerlist(i) = "Payroll"
                                End If

                                Chk_VoucherType.Items.Add(Ledgerlist(i))
                            Catch ex As Exception

                            End Try
                        Next

                    End If
                Next

                ' With all vouchers chosen nothing is checked, because an empty checklist only
                ' matters when the user must pick from it.
                If Rb_AllVch.Checked Then

                ElseIf Rb_SelectedVch.Checked Then
                    If Chk_VoucherType.Items.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If

                End If
                EndProgressBar()

            Catch ex As Exception
                ' Rethrows to the outer handler, which ends the progress bar, restores the Excel
                ' settings and shows the message.
                Throw
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' For each of four expected headers, finds the header's column in row 1, copies values down
    ''' into the blank cells below within the used rows, and then turns the copies into plain
    ''' values.
    ''' </summary>
    Private Sub FillFromAbove()

        STartProgressBar()

        '// store column title, in array from grid
        Dim asColumnTitle As New List(Of String)
        Dim iLoop As Integer
        Dim ColNum As Integer
        Dim rg As Microsoft.Office.Interop.Excel.Range
        Dim sdata As String
        Dim sNofmt As String
        Dim ActiveSheetName As String
        ActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        asColumnTitle.Clear()
        asColumnTitle.Add("Date")
        asColumnTitle.Add("LedgerName")
        asColumnTitle.Add("VchType")
        asColumnTitle.Add("VchNumber")
        Dim sTitle As String = Nothing
        Dim sTitleName As String = Nothing
        Dim ictref As Integer = 0
        ' Row count of the used range, taken as the last row of each fill range; it equals the
        ' last row number when the used range begins at row 1.
        Dim getsiHSCODE As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim iColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
        For iLoop = 0 To asColumnTitle.Count - 1
            sTitle = asColumnTitle.Item(iLoop).ToString()
            ictref = 0

            ' Header text and cell text both keep only letters, digits and underscores before they
            ' are compared, so a cell reading "Ledger Name" matches "LedgerName".
            sTitleName = Regex.Replace(sTitle, "[^A-Za-z0-9_]", "")

            '// search array for column Title
            Try
                Dim iColCounts As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim CellValue As String = Nothing
                ' The first matching column from the left wins. A header that is absent leaves
                ' ictref at 0, and the title is skipped.
                For LpLoop = 1 To iColCounts
                    CellValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, LpLoop).Value
                    If CellValue Is Nothing Then CellValue = ""
                    CellValue = Regex.Replace(CellValue, "[^A-Za-z0-9_]", "")
                    If (CellValue = sTitleName) Then
                        ictref = LpLoop

                        Exit For
                    End If
                Next
            Catch

            End Try
            If ictref = 0 Then Continue For
            With Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).select
                ' Row 1 holds the headers and data starts at row 3; the range runs to the last
                ' used row of the key column.
                rg = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, ictref), Globals.ThisAddIn.Application.Cells(getsiHSCODE, ictref))
            End With

            rg.Select()

            sNofmt = Nothing
            ' Read from the active cell, which is the first cell of rg in row 3; the saved format
            ' is later applied to the filled cells.
            sNofmt = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
            sdata = Nothing

            Try
                ' Cells whose value compares equal to "" are cleared, so that the blank-cell
                ' search below treats cells holding an empty string as blank.
                For Each r As Microsoft.Office.Interop.Excel.Range In rg
                    sdata = r.Value()
                    If sdata = "" Then
                        r.Clear()
                    End If
                Next
            Catch ex As Exception

            End Try

            ColNum = 1
            rg.Select()
            Try
                For Each c As Microsoft.Office.Interop.Excel.Range In rg
                    sdata = c.Value()
                    If sdata = "" Then
                        ' Takes the row of the first blank from its absolute address: "$C$5"
                        ' splits into "", "C" and "5", so ColNum becomes 5. If no blank is found,
                        ' ColNum stays 1 and rg1 starts at the header row.
                        ColNum = Split(c.Address, "$")(2)
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            Dim rg1 As Microsoft.Office.Interop.Excel.Range
            With Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).select
                rg1 = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(ColNum, ictref), Globals.ThisAddIn.Application.Cells(getsiHSCODE, ictref))
            End With

            rg1.Select()

            Try
                ' SpecialCells raises an error when the selection holds no blank cells; the empty
                ' handler absorbs it and the column is left unchanged.
                Globals.ThisAddIn.Application.Selection.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                ' Each blank gets a formula pointing at the cell directly above, so runs of blanks
                ' chain upward. With a value in C4 and blanks in C5 and C6, C5 takes C4 and C6
                ' takes C5, and both end with C4's value.
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                ' Writing the range's values back over itself replaces the formulas with their
                ' results, so later edits above no longer change the filled cells.
                rg1.Value = rg1.Value
                Globals.ThisAddIn.Application.Selection.NumberFormat = sNofmt
                ' Column A gets an m/d/yyyy date format on every pass that reaches here, whichever
                ' column was just filled.
                Globals.ThisAddIn.Application.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception

            End Try

        Next
    End Sub

    ''' <summary>
    ''' Releases the COM reference and forces a garbage collection in Finally, whether or not the
    ''' release succeeded. Because obj is passed ByVal, setting it to Nothing clears only this
    ''' method's copy.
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
    ''' Maps two-digit month text such as "03" to "Mar". Any other input, for example "3" or "13",
    ''' is returned unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then Return "Jan"
            If Num = "02" Then Return "Feb"
            If Num = "03" Then Return "Mar"
            If Num = "04" Then Return "Apr"
            If Num = "05" Then Return "May"
            If Num = "06" Then Return "Jun"
            If Num = "07" Then Return "Jul"
            If Num = "08" Then Return "Aug"
            If Num = "09" Then Return "Sep"
            If Num = "10" Then Return "Oct"
            If Num = "11" Then Return "Nov"
            If Num = "12" Then Return "Dec"
        Catch ex As Exception

        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Writes the text to the fallback file with each line containing "&lt;UDF:" or "&lt;/UDF:"
    ''' dropped whole, so any other markup on such a line is lost as well.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Any earlier copy is deleted first. A failed delete is ignored, and WriteAllLines
                ' then overwrites the file if it can.
                If File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' Splitting on all three line-break forms handles responses with Windows, Unix or old
            ' Mac line endings alike.
            Dim arrStrings As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim myList As List(Of String) = New List(Of String)(arrStrings)

            ' Walks backwards so that RemoveAt does not shift the lines still to be checked.
            For i As Integer = myList.Count - 1 To 0 Step -1
                If myList(i).Contains("<UDF:") = True Or myList(i).Contains("</UDF:") = True Then
                    myList.RemoveAt(i)
                End If
            Next

            ' Errors while writing are swallowed here; AllLedger then loads this path regardless.
            File.WriteAllLines(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML", myList)

        Catch ex As Exception

        End Try
    End Sub
End Class
