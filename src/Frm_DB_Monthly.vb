' Collects a month selection, a workbook name and a save location for a month-wise Day Book or
' Ledger Vouchers run inside Excel, and passes them on through flags in GlobalVariable1. On load
' it sends an XML request to the accounting server to ask whether it is in educational mode and
' keeps the answer in EduMode. cmdOK_Click checks that answer, writes one Yes/No flag per month
' and creates and saves an empty workbook before the form closes. The month boxes share a counter
' that shows the append and consolidate options once two or more months are ticked. A separate
' path, LoadAppendFiles, reads the active sheet's header row and column types through OLE DB in
' ActiveSheet, lists other sheets with matching columns, builds column lists and calls
' AppendFiles1.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Frm_DB_Monthly
    Dim SheetFileName As String = Nothing
    Dim TblName As String = Nothing
    Dim Ledger As String = Nothing
    Dim LedgerName As String = Nothing
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection
    Dim SelectedVoucher As New ArrayList
    ''' <summary>
    ''' Holds the RESULT text of the load-time reply. cmdOK_Click goes on only when it is exactly
    ''' "No", blocks on "Yes", and for any other value, including Nothing when the reply could not
    ''' be read, just closes the form.
    ''' </summary>
    Dim EduMode As String = Nothing
    Dim TotalVchNo As String = Nothing
    ''' <summary>
    ''' Non-empty row-1 header values of the primary sheet, in column order. ActiveSheet fills it
    ''' and LoadAppendFiles turns it into bracketed column lists. It holds whatever values the cells
    ''' return, not only strings.
    ''' </summary>
    Dim PriFileFldOrder As New ArrayList
    Private Sub Frm_DB_Monthly_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared on each load, so a caller that reads DB_MonthWiseWBName after the form closes
        ' sees a name only when cmdOK_Click got past the workbook step during this showing.
        GlobalVariable1.DB_MonthWiseWBName = ""
        Try
            ' Every early exit below ends the progress bar before it returns, so the bar does not
            ' stay on screen when the request or the parse fails.
            GlobalVariable1.STartProgressBar()
            Dim RES1 As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' Asks the server to evaluate a license function with the parameter
                ' IsEducationalMode. The reply is expected to carry the answer at
                ' /ENVELOPE/BODY/DATA/RESULT, which is the path the parse below reads.
                GlobalVariable1.RequestXML = "<ENVELOPE>" +
                                            "<HEADER>" +
                                            "<VERSION>1</VERSION>" +
                                            "<TALLYREQUEST>Export</TALLYREQUEST>" +
                                             "<TYPE>Function</TYPE>" +
                                            "<ID>$$LicenseInfo</ID>" +
                                            "</HEADER>" +
                                             "<BODY>" +
                                             "<DESC>" +
                                              "<FUNCPARAMLIST>" +
                                              "<PARAM>IsEducationalMode</PARAM>" +
                                              "</FUNCPARAMLIST>" +
                                              "</DESC>" +
                                              "</BODY>" +
                                              "</ENVELOPE>"
                RES1 = Nothing

                ' The request is not passed as an argument. This call gets it only through
                ' GlobalVariable1.RequestXML, so the assignment just above must come first.
                RES1 = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every question mark from the reply before parsing. If RES1 is
                    ' Nothing, Replace throws, the empty Catch leaves it Nothing, and the check
                    ' further down ends the load quietly.
                    RES1 = RES1.Replace("?", "")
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
            ' HttpReplace runs both inside the request block and here, each time inside its own
            ' empty Catch, so a failure there never stops the load.
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic a string equals Nothing when it is Nothing or empty. An empty reply
            ' therefore also ends the load here, with no message and with EduMode still Nothing.
            If RES1 = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim inputstring As String = RES1
                ' Removes encoded carriage returns, line feeds and quote entities from the raw
                ' reply before XmlDocument sees it, so none of them can appear in the RESULT text.
                Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim val As String = rgx.Replace(inputstring, "")
                RES1 = val
            Catch ex As Exception
            End Try
            Try
                'Generate collection of XML nodes
                Dim doc As New XmlDocument()
                ' A reply that is not well-formed XML throws here and ends the load with the
                ' parser's message. The form stays open and EduMode stays Nothing, so OK will
                ' close it without doing anything.
                doc.Load(New StringReader(RES1))
                Dim nodelist1 As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                'Loop through collection of XML nodes
                For Each xNode1In As XmlNode In nodelist1
                    'Generate collection of xNode1In's child nodes
                    Dim nodelist2 As XmlNodeList = xNode1In.SelectNodes("DATA")

                    'Loop through collection of child nodes (e.g. xNode1In)
                    For Each xNode2In As XmlNode In nodelist2
                        ' When there are several DATA nodes, the last one with a RESULT child
                        ' wins. A DATA node without RESULT throws on InnerText, the exception is
                        ' swallowed and the earlier value is kept.
                        Try
                            EduMode = xNode2In.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                    Next xNode2In
                Next xNode1In
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' GFName is read as the caller left it. cmdOK_Click later overwrites it with
                ' "DayBook_MonthWise".
                If GlobalVariable1.GFName = "Monthly_Inventory" Then
                    Me.Chk_AppendFiles.Visible = False
                    Me.Chk_Consolidate.Visible = False
                Else
                    Me.Chk_AppendFiles.Visible = True
                    Me.Chk_Consolidate.Visible = True
                End If
            Catch ex As Exception
            End Try
            Try
                ' Only the window title depends on Opt_Monthly. Any other value keeps the title
                ' set in the designer.
                If GlobalVariable1.Opt_Monthly = "Ledger Vouchers" Then
                    Me.Text = "Ledger Vouchers-Monthly"
                ElseIf GlobalVariable1.Opt_Monthly = "Day Book" Then
                    Me.Text = "DB-Monthly"
                End If
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
        End Try
        ' These two lines run after the outer Try whatever happened inside it, so both options
        ' always start hidden. The month CheckedChanged handlers show them again once
        ' checked_count goes above 1.
        Chk_AppendFiles.Visible = False
        Chk_Consolidate.Visible = False
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Callers read Mon_Cancel after the form closes to tell Cancel from OK. cmdOK_Click sets
        ' it to "No" as its first step.
        GlobalVariable1.Mon_Cancel = "Yes"
        Me.Close()

    End Sub

    ''' <summary>
    ''' Validates the input, copies the form state into GlobalVariable1 and creates and saves an
    ''' empty workbook, then closes the form. Each Exit Sub before the final Me.Close leaves the
    ''' form open, so the user can fix the input and press OK again.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            GlobalVariable1.Mon_Cancel = "No"
        Catch ex As Exception
        End Try
        ' Set before any check runs, so GFName is "DayBook_MonthWise" even when a later check
        ' stops the click.
        GlobalVariable1.GFName = "DayBook_MonthWise"
        Try
            ' With DisplayAlerts off, Excel does not ask before SaveAs replaces a file. With
            ' ScreenUpdating off, the new workbook is not drawn while it is created.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' "Yes" shows a message and keeps the form open. Only "No" reaches the flags and the
            ' workbook step. Any other value skips both and falls through to Me.Close.
            If EduMode = "Yes" Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("This function cannot be performed when Tally is in Educational Mode.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf EduMode = "No" Then
                ' Trimming an empty or all-space box gives "", which equals Nothing in Visual
                ' Basic. A blank name therefore puts the error icon on the box and keeps the form
                ' open.
                If Trim(Txt_WorkbookName.Text) = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    ErrorProvider1.SetError(Txt_WorkbookName, "Please Enter Workbook Name")
                    Exit Sub
                End If
                Try
                    ' This step only checks that at least one month is ticked. The per-month flags
                    ' are written in the next block.
                    If Chk_April.Checked = True Or Chk_May.Checked = True Or Chk_June.Checked = True Or Chk_July.Checked = True Or
                        Chk_Aug.Checked = True Or Chk_Sep.Checked = True Or Chk_Oct.Checked = True Or Chk_Nov.Checked = True Or
                        Chk_Dec.Checked = True Or Chk_Jan.Checked = True Or Chk_Feb.Checked = True Or Chk_Mar.Checked = True Then
                    Else
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("Please select at least one month to perform this function", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Every month gets an explicit "Yes" or "No", so flags left from an earlier
                    ' use of the form are always overwritten. Checked is Boolean, so one of the
                    ' two branches runs each time.
                    If Chk_April.Checked = True Then
                        GlobalVariable1.Mon_Apr = "Yes"
                    ElseIf Chk_April.Checked = False Then
                        GlobalVariable1.Mon_Apr = "No"
                    End If
                    If Chk_May.Checked = True Then
                        GlobalVariable1.Mon_May = "Yes"
                    ElseIf Chk_May.Checked = False Then
                        GlobalVariable1.Mon_May = "No"
                    End If
                    If Chk_June.Checked = True Then
                        GlobalVariable1.Mon_June = "Yes"
                    ElseIf Chk_June.Checked = False Then
                        GlobalVariable1.Mon_June = "No"
                    End If
                    If Chk_July.Checked = True Then
                        GlobalVariable1.Mon_July = "Yes"
                    ElseIf Chk_July.Checked = False Then
                        GlobalVariable1.Mon_July = "No"
                    End If
                    If Chk_Aug.Checked = True Then
                        GlobalVariable1.Mon_Aug = "Yes"
                    ElseIf Chk_Aug.Checked = False Then
                        GlobalVariable1.Mon_Aug = "No"
                    End If
                    If Chk_Sep.Checked = True Then
                        GlobalVariable1.Mon_Sep = "Yes"
                    ElseIf Chk_Sep.Checked = False Then
                        GlobalVariable1.Mon_Sep = "No"
                    End If
                    If Chk_Oct.Checked = True Then
                        GlobalVariable1.Mon_Oct = "Yes"
                    ElseIf Chk_Oct.Checked = False Then
                        GlobalVariable1.Mon_Oct = "No"
                    End If
                    If Chk_Nov.Checked = True Then
                        GlobalVariable1.Mon_Nov = "Yes"
                    ElseIf Chk_Nov.Checked = False Then
                        GlobalVariable1.Mon_Nov = "No"
                    End If
                    If Chk_Dec.Checked = True Then
                        GlobalVariable1.Mon_Dec = "Yes"
                    ElseIf Chk_Dec.Checked = False Then
                        GlobalVariable1.Mon_Dec = "No"
                    End If
                    If Chk_Jan.Checked = True Then
                        GlobalVariable1.Mon_Jan = "Yes"
                    ElseIf Chk_Jan.Checked = False Then
                        GlobalVariable1.Mon_Jan = "No"
                    End If
                    If Chk_Feb.Checked = True Then
                        GlobalVariable1.Mon_Feb = "Yes"
                    ElseIf Chk_Feb.Checked = False Then
                        GlobalVariable1.Mon_Feb = "No"
                    End If
                    If Chk_Mar.Checked = True Then
                        GlobalVariable1.Mon_Mar = "Yes"
                    ElseIf Chk_Mar.Checked = False Then
                        GlobalVariable1.Mon_Mar = "No"
                    End If
                    ' The order matters for Mon_Consolidate. The append box sets it to "Yes" or
                    ' "No" first, then a ticked consolidate box forces it to "Yes", and an
                    ' unticked one leaves it unchanged. For example, append off and consolidate on
                    ' give Mon_Consolidate "Yes", Mon_AppendSht2Delete "No" and
                    ' DB_Monthly_Consolidate "Yes".
                    If Chk_AppendFiles.Checked = True Then
                        GlobalVariable1.Mon_Consolidate = "Yes"
                        GlobalVariable1.Mon_AppendSht2Delete = "Yes"
                    ElseIf Chk_AppendFiles.Checked = False Then
                        GlobalVariable1.Mon_Consolidate = "No"
                        GlobalVariable1.Mon_AppendSht2Delete = "No"
                    End If
                    If Chk_Consolidate.Checked = True Then
                        GlobalVariable1.Mon_Consolidate = "Yes"
                        GlobalVariable1.DB_Monthly_Consolidate = "Yes"
                    ElseIf Chk_Consolidate.Checked = False Then
                        GlobalVariable1.DB_Monthly_Consolidate = "No"
                    End If

                    ' The two location radio buttons are stored as separate flags. The next block
                    ' tests the user location first. With neither set, no workbook is created, but
                    ' the name is still stored.
                    If Rb_UserLocation.Checked = True Then
                        GlobalVariable1.Mon_UserLocation = "Yes"
                    ElseIf Rb_UserLocation.Checked = False Then
                        GlobalVariable1.Mon_UserLocation = "No"
                    End If

                    If Rb_DefaultLocation.Checked = True Then
                        GlobalVariable1.Mon_DefaultLocation = "Yes"
                    ElseIf Rb_DefaultLocation.Checked = False Then
                        GlobalVariable1.Mon_DefaultLocation = "No"
                    End If

                    ' Mon_WorkBookName keeps the text untrimmed, while DB_MonthWiseWBName below
                    ' keeps it trimmed, so a name with outer spaces differs between the two.
                    GlobalVariable1.Mon_WorkBookName = Txt_WorkbookName.Text

                Catch ex As Exception
                End Try
                Try
                    If GlobalVariable1.Mon_UserLocation = "Yes" Then
                        GlobalVariable1.EndProgressBar()
                        ' Cancelling the folder dialog keeps the form open and creates no
                        ' workbook. Choosing OK also copies the chosen path into the path box.
                        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            Me.Txt_WorkbookPath.Text = FolderBrowserDialog1.SelectedPath
                        Else
                            GlobalVariable1.EndProgressBar()
                            Exit Sub
                        End If

                        ' Adding a backslash doubles it when the chosen path already ends in one.
                        ' For example, "D:\" becomes "D:\\"; TrimEnd then strips every trailing
                        ' backslash to give "D:", and one is added back to give "D:\". A path such
                        ' as "D:\Reports" becomes "D:\Reports\" and skips the fix.
                        Dim FP As String = Me.Txt_WorkbookPath.Text & "\"
                        If FP.Contains("\\") Then
                            FP = FP.TrimEnd("\")
                            FP = FP & "\"
                        End If

                        Dim FN As String = Nothing
                        ' If a file with this name is already in the folder, the name gets the
                        ' current day, month, year, hour, minute and second appended, each without
                        ' zero padding, so second 9 adds "_9" rather than "_09".
                        FN = GlobalVariable1.Mon_WorkBookName & ".xlsx"
                        If File.Exists(FP & FN) Then
                            FN = GlobalVariable1.Mon_WorkBookName & "_" & Now.Day & "_" & Now.Month & "_" & Now.Year & "_" & Now.Hour & "_" & Now.Minute & "_" & Now.Second & ".xlsx"
                        End If

                        ' Workbooks.Add makes the new workbook the active one, so ActiveWorkbook
                        ' on the next line is the workbook just added.
                        Globals.ThisAddIn.Application.Workbooks.Add()
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(FP & FN)

                    ElseIf GlobalVariable1.Mon_DefaultLocation = "Yes" Then
                        ' The folder is per Windows user name under ProgramData. Nothing here
                        ' creates it, and a failed SaveAs is reported by the Catch below.
                        Dim FP As String = "C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\"
                        ' Same naming rule as the user-location branch: the plain name first, then
                        ' the time-stamped name if that file already exists in the folder.
                        Dim FN As String = GlobalVariable1.Mon_WorkBookName & ".xlsx"
                        If File.Exists(FP & FN) Then
                            FN = GlobalVariable1.Mon_WorkBookName & "_" & Now.Day & "_" & Now.Month & "_" & Now.Year & "_" & Now.Hour & "_" & Now.Minute & "_" & Now.Second & ".xlsx"
                        End If
                        Globals.ThisAddIn.Application.Workbooks.Add()
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(FP & FN)
                    End If
                    ' Reached only when the save succeeded or no location flag was set. The Catch
                    ' below exits before this line, so a failed save leaves the name empty, as
                    ' Load set it.
                    GlobalVariable1.DB_MonthWiseWBName = Trim(Txt_WorkbookName.Text)
                Catch ex As Exception
                    ' A failed Add or SaveAs turns screen updating back on, shows Excel's message
                    ' and keeps the form open for another try.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End Try
            End If
        Catch ex As Exception
        End Try
        ' Also reached when EduMode is neither "Yes" nor "No", or when an unexpected error is
        ' swallowed by the outer Catch, so the form can close with no flags written.
        Me.Close()

    End Sub
    ''' <summary>
    ''' Writes XmlStr to test_Db.XML under pfFolderPath with every line that holds an opening or
    ''' closing UDF tag removed. All errors are swallowed, so the caller cannot tell whether the
    ''' file was written.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)

        Dim Lines() As String
        Dim newLines As List(Of String)
        Try
            Try
                ' A failed delete is ignored. WriteAllLines below replaces an existing file
                ' anyway.
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' The separators are tried from the start of the array, so a CR LF pair counts as one
            ' break through vbCrLf rather than as a CR and an LF with an empty line between them.
            Lines = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            newLines = New List(Of String)(Lines)
            ' Walks backwards so that RemoveAt does not shift lines not yet visited. For example,
            ' the lines "<A>", "<UDF:X>1</UDF:X>", "</A>" lose only the middle line. For a UDF
            ' element spread over several lines, only the lines holding its tags are removed and
            ' the lines between them stay.
            For I = newLines.Count - 1 To 0 Step -1
                If newLines(I).Contains("<UDF:") = True Or newLines(I).Contains("</UDF:") = True Then
                    newLines.RemoveAt(I)
                End If
            Next
            System.IO.File.WriteAllLines((GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML"), newLines)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps a two-digit month number to a three-letter name, for example "04" to "Apr". Any other
    ''' input is returned unchanged, so "4" or "13" comes back as it was, and callers must pass
    ''' zero-padded numbers.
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

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' ReleaseComObject lowers the reference count of the runtime wrapper. Setting obj to
            ' Nothing clears only this ByVal parameter, not the caller's variable.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' In Finally, so a collection runs whether or not the release threw, for example when
            ' obj is not a COM object.
            GC.Collect()
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    End Sub
 
    ''' <summary>
    ''' Setting Checked raises a month's CheckedChanged only when the value really changes, so
    ''' checked_count stays in step. For example, ticking this box with April already ticked adds 11
    ''' to the count, not 12.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            Chk_April.Checked = True
            Chk_May.Checked = True
            Chk_June.Checked = True
            Chk_July.Checked = True
            Chk_Aug.Checked = True
            Chk_Sep.Checked = True
            Chk_Oct.Checked = True
            Chk_Nov.Checked = True
            Chk_Dec.Checked = True
            Chk_Jan.Checked = True
            Chk_Feb.Checked = True
            Chk_Mar.Checked = True
        Else
            Chk_April.Checked = False
            Chk_May.Checked = False
            Chk_June.Checked = False
            Chk_July.Checked = False
            Chk_Aug.Checked = False
            Chk_Sep.Checked = False
            Chk_Oct.Checked = False
            Chk_Nov.Checked = False
            Chk_Dec.Checked = False
            Chk_Jan.Checked = False
            Chk_Feb.Checked = False
            Chk_Mar.Checked = False
        End If
    End Sub

    Private Sub Txt_FinYear_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_FinYear.KeyPress
        ' Backspace (8) and the ASCII digits 48 to 57 ('0' to '9') are let through. Any other key
        ' is marked handled and is not typed.
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Txt_FinYear_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_FinYear.Leave
        ' The text is compared as a number. 2100 or more and 1900 or less are cleared with an
        ' error, so only 1901 to 2099 clear the error provider. An empty box is left as it is.
        If Txt_FinYear.Text = "" Then Exit Sub
        If Txt_FinYear.Text >= 2100 Then
            ErrorProvider1.SetError(Txt_FinYear, "Please enter a value less then 2100")
            Txt_FinYear.Text = ""
        ElseIf Txt_FinYear.Text <= 1900 Then
            ErrorProvider1.SetError(Txt_FinYear, "Please enter a value greater then 1900")
            Txt_FinYear.Text = ""
        ElseIf Txt_FinYear.Text <= 2100 And Txt_FinYear.Text >= 1900 Then
            ErrorProvider1.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Quarters follow a year that starts in April: Q1 is April to June and Q4 is January to March.
    ''' A CheckBox toggles before it raises Click, so Checked already holds the new state here. Each
    ''' month change goes through that month's CheckedChanged and its counting.
    ''' </summary>
    Private Sub Chk_SelectQ1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_SelectQ1.Click

        If Chk_SelectQ1.Checked = True Then
            Chk_April.Checked = True
            Chk_May.Checked = True
            Chk_June.Checked = True
        Else
            Chk_April.Checked = False
            Chk_May.Checked = False
            Chk_June.Checked = False
        End If

    End Sub

    Private Sub Chk_SelectQ2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_SelectQ2.Click
        If Chk_SelectQ2.Checked = True Then
            Chk_July.Checked = True
            Chk_Aug.Checked = True
            Chk_Sep.Checked = True
        Else
            Chk_July.Checked = False
            Chk_Aug.Checked = False
            Chk_Sep.Checked = False
        End If
    End Sub

    Private Sub Chk_SelectQ3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_SelectQ3.Click
        If Chk_SelectQ3.Checked = True Then
            Chk_Oct.Checked = True
            Chk_Nov.Checked = True
            Chk_Dec.Checked = True
        Else
            Chk_Oct.Checked = False
            Chk_Nov.Checked = False
            Chk_Dec.Checked = False
        End If
    End Sub

    Private Sub Chk_SelectQ4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_SelectQ4.Click
        If Chk_SelectQ4.Checked = True Then
            Chk_Jan.Checked = True
            Chk_Feb.Checked = True
            Chk_Mar.Checked = True
        Else
            Chk_Jan.Checked = False
            Chk_Feb.Checked = False
            Chk_Mar.Checked = False
        End If
    End Sub


    ''' <summary>
    ''' Runs ActiveSheet to find sheets that match the primary sheet, ticks them all, records them
    ''' as secondary tables, builds the column lists from the primary headers and then calls
    ''' AppendFiles1.
    ''' </summary>
    Private Sub LoadAppendFiles()
        Try
            ' ActiveSheet fills PriFileFldOrder, the column-type lists and ChkLB_AppendFiles, and
            ' swallows its own errors. If it fails early, the list below is simply empty.
            Call ActiveSheet()
        Catch ex As Exception
        End Try
        ' Every listed sheet is ticked before counting, so Count equals the number of matching
        ' sheets, and the message below appears only when no sheet matched.
        For I = 0 To ChkLB_AppendFiles.Items.Count - 1
            ChkLB_AppendFiles.SetItemChecked(I, True)
        Next
        GlobalVariable1.EmptyGlobalVariables()
        GlobalVariable1.gReActualcond = Nothing
        GlobalVariable1.gReFirstFld = Nothing
        GlobalVariable1.gReSecFld = Nothing
        Try
            ' Starting both strings at "" lets the loop below concatenate onto them after the
            ' Nothing resets above.
            GlobalVariable1.gReFirstFld = ""
            GlobalVariable1.gReSecFld = ""
            GlobalVariable1.AppendSecTblList = New ArrayList
            Dim Count As Integer = 0
            Dim I As Integer
            Dim JoinWith As String

            For I = 0 To ChkLB_AppendFiles.Items.Count - 1
                ' Each selected sheet is stored as its name plus "$", for example "Apr" becomes
                ' "Apr$". No quotes are added here, unlike the tabname rule in ActiveSheet.
                JoinWith = ChkLB_AppendFiles.Items.Item(I).ToString & "$"
                If ChkLB_AppendFiles.GetItemChecked(I) = True Then
                    Count = Count + 1
                    GlobalVariable1.AppendSecTblList.Add(JoinWith)
                End If
            Next
            If Count = 0 Then
                MessageBox.Show("Please select at least one secondary file to Append Files", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                ' DialogResult None keeps a modally shown form open after the message.
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub

            End If


            ' Builds the two column lists from the primary header row. For example, headers Date
            ' and Amount give "[Date],[Amount]" and "a.[Date],a.[Amount]" once the trailing comma
            ' is cut. With no header cells, Substring gets length -1 and throws into the Catch,
            ' which shows PRISAREX_Err_Msg.
            For I = 0 To PriFileFldOrder.Count - 1
                GlobalVariable1.gReSecFld = GlobalVariable1.gReSecFld & "[" & PriFileFldOrder(I) & "],"
                GlobalVariable1.gReFirstFld = GlobalVariable1.gReFirstFld & "a.[" & PriFileFldOrder(I) & "],"
            Next
            GlobalVariable1.gReSecFld = GlobalVariable1.gReSecFld.Substring(0, GlobalVariable1.gReSecFld.Length - 1)
            GlobalVariable1.gReFirstFld = GlobalVariable1.gReFirstFld.Substring(0, GlobalVariable1.gReFirstFld.Length - 1)
            ' Removes "[sc_no]," from the secondary list only, and only when a comma follows it.
            ' For example, "[sc_no],[Date],[Amount]" becomes "[Date],[Amount]" while gReFirstFld
            ' keeps "a.[sc_no]". If sc_no is the last header, its comma was cut above and it
            ' stays.
            GlobalVariable1.gReSecFld = GlobalVariable1.gReSecFld.Replace("[sc_no],", Nothing)
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' AppendFiles1 takes no arguments. The values it gets from this form are the ones just
            ' left in GlobalVariable1.
            Call GlobalVariable1.AppendFiles1()
            Call GlobalVariable1.EnableDisableMenuAfterExcelView()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            Globals.ThisAddIn.Application.DisplayFormulaBar = True
            Me.Close()
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
        Catch
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(GlobalVariable1.PRISAREX_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            Exit Sub
        End Try
        Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault

    End Sub

    ''' <summary>
    ''' Treats the active sheet as the primary table. It reads its header row, sorts its columns
    ''' into type lists from the OLE DB schema, lists the other sheets and then calls
    ''' Fetch_Matching_Sheets_And_Load_in_CheckBox to fill ChkLB_AppendFiles.
    ''' </summary>
    Private Sub ActiveSheet()
        Try


            ' Everything is cleared before it is refilled, so repeated calls do not pile up
            ' entries from an earlier primary sheet.
            PriFileFldOrder.Clear()
            GlobalVariable1.EmptyGlobalVariables()
            GlobalVariable1.gCFNum.Clear()
            GlobalVariable1.gCFDate.Clear()
            GlobalVariable1.gCFMoney.Clear()
            GlobalVariable1.gCFStr.Clear()
            GlobalVariable1.gCFAllFields.Clear()
            GlobalVariable1.PriName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                ' Empty header cells are skipped, so the list keeps column order with the gaps
                ' closed. For example, A1 "Date", B1 empty and C1 "Amount" give Date, Amount.
                Dim l As Object = Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.PriName).UsedRange.Columns.Count
                For col = 1 To l
                    If Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.PriName).Cells(1, col).value IsNot Nothing Then
                        PriFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.PriName).Cells(1, col).value)
                    End If
                Next
            Catch ex As Exception
            End Try
            PriLst.Clear()
            Seclst.Clear()
            Dim connect As New OleDbConnection
            Dim dt As New DataTable
            Dim dt1 As New DataTable
            Dim dt2 As New DataTable
            Dim i As Integer
            ' Reads the workbook file at FullName through the ACE OLE DB provider. HDR=YES makes
            ' row 1 supply the column names.
            connect = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & Globals.ThisAddIn.Application.ActiveWorkbook.FullName & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            connect.Open()
            GlobalVariable1.tabname = GlobalVariable1.PriName
            ' Builds the table name that the schema uses for the sheet. Names with a space, a
            ' leading digit from 1 to 9, or one of the listed symbols are wrapped in quotes. For
            ' example, "Sales Apr" gives "'Sales Apr$'" and "Apr-Jun" gives "'Apr-Jun$'", while
            ' "April" gives "April$".
            If GlobalVariable1.tabname.Contains(" ") Then
                GlobalVariable1.tabname = "'" & GlobalVariable1.tabname & "$'"
            ElseIf GlobalVariable1.tabname.StartsWith("1") = True Or GlobalVariable1.tabname.StartsWith("2") = True Or
                             GlobalVariable1.tabname.StartsWith("3") = True Or GlobalVariable1.tabname.StartsWith("4") = True Or
                             GlobalVariable1.tabname.StartsWith("5") = True Or GlobalVariable1.tabname.StartsWith("6") = True Or
                             GlobalVariable1.tabname.StartsWith("7") = True Or GlobalVariable1.tabname.StartsWith("8") = True Or GlobalVariable1.tabname.StartsWith("9") = True Then
                GlobalVariable1.tabname = "'" & GlobalVariable1.tabname & "$'"
            ElseIf GlobalVariable1.tabname.StartsWith("@") = True Or GlobalVariable1.tabname.StartsWith("!") = True Or
                                GlobalVariable1.tabname.StartsWith("#") = True Or
                                GlobalVariable1.tabname.StartsWith("$") = True Or GlobalVariable1.tabname.StartsWith("%") = True Or
                                GlobalVariable1.tabname.StartsWith("^") = True Or
                                GlobalVariable1.tabname.StartsWith("&") = True Or GlobalVariable1.tabname.StartsWith("*") = True Or GlobalVariable1.tabname.StartsWith("`") = True Then
                GlobalVariable1.tabname = "'" & GlobalVariable1.tabname & "$'"
            ElseIf GlobalVariable1.tabname.Contains("-") = True Or GlobalVariable1.tabname.Contains(".") = True Or
                GlobalVariable1.tabname.Contains(",") = True Or
                                GlobalVariable1.tabname.Contains("@") = True Or GlobalVariable1.tabname.Contains("!") = True Or
                                GlobalVariable1.tabname.Contains("#") = True Or
                                GlobalVariable1.tabname.Contains("$") = True Or GlobalVariable1.tabname.Contains("%") = True Or
                                GlobalVariable1.tabname.Contains("^") = True Or
                                GlobalVariable1.tabname.Contains("&") = True Or GlobalVariable1.tabname.Contains("*") = True Or GlobalVariable1.tabname.Contains("`") = True Then
                GlobalVariable1.tabname = "'" & GlobalVariable1.tabname & "$'"
            Else
                GlobalVariable1.tabname = GlobalVariable1.tabname & "$"
            End If
            ' The unrestricted Tables schema lists every table the provider sees in the file. The
            ' Columns schema restricted to tabname gives one row per column of the primary sheet,
            ' together with its DATA_TYPE.
            dt = connect.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})
            dt1 = connect.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, GlobalVariable1.tabname, Nothing})
            Dim PriTblColumnCount As Integer = dt1.Rows.Count
            ' i ends as the index of the last schema row whose TABLE_NAME equals tabname. If no
            ' row matches, i stays 0.
            For j = 0 To dt.Rows.Count - 1
                If dt.Rows(j)("TABLE_NAME").ToString = GlobalVariable1.tabname Then i = j
            Next
            For j = 0 To dt1.Rows.Count - 1
                ' Columns are kept only when that schema row's TABLE_TYPE is "TABLE". Each kept
                ' column goes to PriLst and gCFAllFields and to one type list chosen by its
                ' DATA_TYPE code, with the first matching branch winning. A code that is in none
                ' of the lists leaves the column out of every list.
                If dt.Rows(i)("TABLE_TYPE").ToString = "TABLE" Then
                    Dim Dt1Value = dt1.Rows(j)("DATA_TYPE")

                    If Dt1Value = 130 OrElse Dt1Value = 201 OrElse Dt1Value = 129 OrElse Dt1Value = 202 Then
                        PriLst.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                        GlobalVariable1.gCFStr.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                        GlobalVariable1.gCFAllFields.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                    ElseIf Dt1Value = 3 OrElse Dt1Value = 4 OrElse Dt1Value = 2 OrElse Dt1Value = 14 OrElse Dt1Value = 5 OrElse Dt1Value = 131 _
                            OrElse Dt1Value = 16 OrElse Dt1Value = 21 OrElse Dt1Value = 19 OrElse Dt1Value = 18 OrElse Dt1Value = 17 OrElse Dt1Value = 20 Then
                        PriLst.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                        GlobalVariable1.gCFNum.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                        GlobalVariable1.gCFAllFields.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                    ElseIf Dt1Value = 7 OrElse Dt1Value = 133 OrElse Dt1Value = 135 OrElse Dt1Value = 131 Then
                        PriLst.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                        GlobalVariable1.gCFDate.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                        GlobalVariable1.gCFAllFields.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                    ElseIf Dt1Value = 6 Then
                        PriLst.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                        GlobalVariable1.gCFMoney.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                        GlobalVariable1.gCFAllFields.Add(dt1.Rows(j)("COLUMN_NAME").ToString)
                    End If
                End If
            Next
            connect.Close()

            ' Offers every sheet name with "$" and "'" removed, then drops the primary sheet by
            ' name, so only the other sheets are checked as secondaries.
            cboAppendSecondaryFile.Items.Clear()
            Dim newFN As String = Nothing
            For s As Integer = 1 To Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Count
                newFN = Globals.ThisAddIn.Application.Worksheets(s).Name
                newFN = newFN.Replace("$", "")
                newFN = newFN.Replace("'", "")
                cboAppendSecondaryFile.Items.Add(newFN)
                cboAppendPrimaryFile.Items.Add(newFN)
            Next
            cboAppendSecondaryFile.Items.Remove(GlobalVariable1.PriName)
            ChkLB_AppendFiles.Items.Clear()
            lstSelFlds.Items.Clear()
            ' Fills ChkLB_AppendFiles. Return leaves it empty after the message, and
            ' LoadAppendFiles then stops at its own Count check.
            Fetch_Matching_Sheets_And_Load_in_CheckBox()
            If ChkLB_AppendFiles.Items.Count = 0 Then
                MessageBox.Show("No Matching files available to Append", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Header values of the secondary sheet being checked. The list is cleared for each sheet, so
    ''' afterwards it holds the last sheet that was read.
    ''' </summary>
    Dim SecFileFldOrder As New ArrayList
    Dim PriLst As New ArrayList
    Dim Seclst As New ArrayList
    ''' <summary>
    ''' Quoted table names of the sheets matched in the current pass. It is cleared at the start of
    ''' each pass.
    ''' </summary>
    Dim AppendTBlList As New ArrayList
    ''' <summary>
    ''' For each non-primary sheet, compares its column count and its sorted column names with the
    ''' primary sheet's. Sheets that match are added to ChkLB_AppendFiles and their table names to
    ''' AppendTBlList.
    ''' </summary>
    Private Sub Fetch_Matching_Sheets_And_Load_in_CheckBox()
        Dim r As Integer
        ' A copy taken before the loop, because PriLst is cleared for every sheet and can only be
        ' refilled from this copy.
        Dim PriCols As New ArrayList(PriLst)
        AppendTBlList.Clear()
        Try
            For i = 0 To cboAppendSecondaryFile.Items.Count - 1
                SecFileFldOrder.Clear()
                Dim connect As New OleDbConnection
                Try
                    ' Reads the header row the same way as ActiveSheet, skipping empty cells.
                    Dim l As Object = Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.Items(i).ToString).UsedRange.Columns.Count
                    For j = 1 To l
                        If Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.Items(i).ToString).Cells(1, j).value IsNot Nothing Then
                            SecFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.Items(i).ToString).Cells(1, j).value)
                        End If
                    Next
                    lstSelFlds.Items.Clear()
                    PriLst.Clear()
                    Seclst.Clear()
                    Dim dt As New DataTable
                    Dim dt1 As New DataTable
                    Dim dt3 As New DataTable
                    ' A new connection for each sheet. The Finally below closes it however the
                    ' iteration ends.
                    connect = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & Globals.ThisAddIn.Application.ActiveWorkbook.FullName & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    connect.Open()

                    dt = connect.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})

                    ' Uses the same quoting rule as tabname in ActiveSheet, so the name matches
                    ' the schema's TABLE_NAME form.
                    GlobalVariable1.setabname = cboAppendSecondaryFile.Items(i).ToString
                    If GlobalVariable1.setabname.Contains(" ") Then
                        GlobalVariable1.setabname = "'" & GlobalVariable1.setabname & "$'"
                    ElseIf GlobalVariable1.setabname.StartsWith("1") = True Or GlobalVariable1.setabname.StartsWith("2") = True Or
                                        GlobalVariable1.setabname.StartsWith("3") = True Or GlobalVariable1.setabname.StartsWith("4") = True Or
                                        GlobalVariable1.setabname.StartsWith("5") = True Or GlobalVariable1.setabname.StartsWith("6") = True Or
                                        GlobalVariable1.setabname.StartsWith("7") = True Or GlobalVariable1.setabname.StartsWith("8") = True Or GlobalVariable1.setabname.StartsWith("9") = True Then
                        GlobalVariable1.setabname = "'" & GlobalVariable1.setabname & "$'"
                    ElseIf GlobalVariable1.setabname.StartsWith("@") = True Or GlobalVariable1.setabname.StartsWith("!") = True Or
                                            GlobalVariable1.setabname.StartsWith("#") = True Or
                                            GlobalVariable1.setabname.StartsWith("$") = True Or GlobalVariable1.setabname.StartsWith("%") = True Or
                                            GlobalVariable1.setabname.StartsWith("^") = True Or
                                            GlobalVariable1.setabname.StartsWith("&") = True Or GlobalVariable1.setabname.StartsWith("*") = True Or GlobalVariable1.setabname.StartsWith("`") = True Then
                        GlobalVariable1.setabname = "'" & GlobalVariable1.setabname & "$'"
                    ElseIf GlobalVariable1.setabname.Contains("-") = True Or GlobalVariable1.setabname.Contains(".") = True Or
                        GlobalVariable1.setabname.Contains(",") = True Or
                                            GlobalVariable1.setabname.Contains("@") = True Or GlobalVariable1.setabname.Contains("!") = True Or
                                            GlobalVariable1.setabname.Contains("#") = True Or
                                            GlobalVariable1.setabname.Contains("$") = True Or GlobalVariable1.setabname.Contains("%") = True Or
                                            GlobalVariable1.setabname.Contains("^") = True Or
                                            GlobalVariable1.setabname.Contains("&") = True Or GlobalVariable1.setabname.Contains("*") = True Or GlobalVariable1.setabname.Contains("`") = True Then
                        GlobalVariable1.setabname = "'" & GlobalVariable1.setabname & "$'"
                    Else
                        GlobalVariable1.setabname = GlobalVariable1.setabname & "$"
                    End If
                    dt1 = connect.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, GlobalVariable1.setabname, Nothing})

                    Dim SecTblColumnCount As Integer = dt1.Rows.Count

                    ' Reads the primary column count through tabname, which ActiveSheet sets, so
                    ' ActiveSheet must run first. Only sheets with the same count go further. For
                    ' example, a primary sheet with 5 columns skips a secondary sheet with 6.
                    dt3 = connect.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, GlobalVariable1.tabname, Nothing})
                    Dim PriTblColumnCount As Integer = dt3.Rows.Count
                    If PriTblColumnCount = SecTblColumnCount Then
                        ' PriLst was cleared a few lines up, so here it is refilled with the
                        ' primary columns collected in ActiveSheet.
                        For rel = 0 To PriCols.Count - 1
                            PriLst.Add(PriCols(rel))
                        Next

                        ' Seclst takes column names whose DATA_TYPE is in the same code lists as
                        ' in ActiveSheet. Only money-code columns are also added to the shared
                        ' AppField, which grows with every sheet that reaches this step.
                        For col = 0 To dt1.Rows.Count - 1
                            If dt.Rows(r)("TABLE_TYPE").ToString = "TABLE" Then
                                Dim Dt1Value = dt1.Rows(col)("DATA_TYPE")

                                If Dt1Value = 130 OrElse Dt1Value = 201 OrElse Dt1Value = 129 OrElse Dt1Value = 202 Then
                                    Seclst.Add(dt1.Rows(col)("COLUMN_NAME").ToString)

                                ElseIf Dt1Value = 3 OrElse Dt1Value = 4 OrElse Dt1Value = 2 OrElse Dt1Value = 14 OrElse Dt1Value = 5 OrElse Dt1Value = 131 OrElse
                                    Dt1Value = 16 OrElse Dt1Value = 21 OrElse Dt1Value = 19 OrElse Dt1Value = 18 OrElse Dt1Value = 17 OrElse Dt1Value = 20 Then
                                    Seclst.Add(dt1.Rows(col)("COLUMN_NAME").ToString)
                                ElseIf Dt1Value = 7 OrElse Dt1Value = 133 OrElse Dt1Value = 135 OrElse Dt1Value = 131 Then
                                    Seclst.Add(dt1.Rows(col)("COLUMN_NAME").ToString)

                                ElseIf Dt1Value = 6 Then
                                    Seclst.Add(dt1.Rows(col)("COLUMN_NAME").ToString)
                                    GlobalVariable1.AppField.Add(dt1.Rows(col)("COLUMN_NAME").ToString)
                                End If
                            End If
                        Next
                        ' Sorting makes the comparison ignore column order. For example, primary
                        ' Date, Amount and secondary Amount, Date both sort to Amount, Date and
                        ' match.
                        PriLst.Sort()
                        Seclst.Sort()

                        Dim AllFieldsMatch As Boolean = True
                        ' Compares names position by position over the primary list and stops at
                        ' the first difference. If Seclst is shorter, indexing past its end throws
                        ' and the Catch skips the sheet. Once the comparison reaches a name equal
                        ' to the last ones, lstSelFlds is loaded with Seclst.
                        For fld = 0 To PriLst.Count - 1
                            If PriLst(fld) = Seclst(fld) Then
                                If PriLst(fld) = PriLst(PriLst.Count - 1) And PriLst(PriLst.Count - 1) = Seclst(Seclst.Count - 1) Then
                                    lstSelFlds.Items.Clear()
                                    For J = 0 To Seclst.Count - 1
                                        lstSelFlds.Items.Add(Seclst(J))
                                    Next
                                End If
                            Else
                                AllFieldsMatch = False
                                Exit For
                            End If
                        Next
                        If AllFieldsMatch Then
                            ' The sheet is listed only when lstSelFlds holds as many names as
                            ' PriLst, which shows that the step above ran. lstSelFlds is then
                            ' refilled with the secondary headers in sheet order.
                            If lstSelFlds.Items.Count = PriLst.Count Then
                                ChkLB_AppendFiles.Items.Add(cboAppendSecondaryFile.Items(i).ToString)
                                lstSelFlds.Items.Clear()
                                For J = 0 To SecFileFldOrder.Count - 1
                                    lstSelFlds.Items.Add(SecFileFldOrder(J).ToString)
                                Next
                            End If
                            ' The message appears when the same quoted table name has already been
                            ' recorded in this pass. Otherwise the name is added.
                            If AppendTBlList.Contains(GlobalVariable1.setabname) = True Then
                                MessageBox.Show("Selected file has already been selected", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                AppendTBlList.Add(GlobalVariable1.setabname)
                            End If
                            connect.Close()
                        End If
                    End If
                Catch ex As Exception
                Finally
                    connect.Close()
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_UserLocation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_UserLocation.CheckedChanged

    End Sub

    ''' <summary>
    ''' Number of ticked month boxes. It changes only in the month CheckedChanged handlers and
    ''' decides whether the append and consolidate options are visible.
    ''' </summary>
    Dim checked_count As Integer = 0
    ''' <summary>
    ''' Adds one on a tick and subtracts one on an untick, then shows both options only when more
    ''' than one month is ticked. For example, ticking April gives 1 and keeps them hidden, ticking
    ''' May gives 2 and shows them, and unticking April gives 1 and hides them again.
    ''' </summary>
    Private Sub Chk_April_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_April.CheckedChanged
        If Chk_April.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same counting as April. The three Q1 months change together when Chk_SelectQ1 is clicked,
    ''' adding or removing up to three.
    ''' </summary>
    Private Sub Chk_May_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_May.CheckedChanged
        If Chk_May.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    Private Sub Chk_June_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_June.CheckedChanged
        If Chk_June.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    Private Sub Chk_July_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_July.CheckedChanged
        If Chk_July.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Aug belongs to Q2 with July and Sep, and each of the three changes through its own handler
    ''' when Chk_SelectQ2 is clicked.
    ''' </summary>
    Private Sub Chk_Aug_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Aug.CheckedChanged
        If Chk_Aug.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    Private Sub Chk_Sep_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Sep.CheckedChanged
        If Chk_Sep.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    Private Sub Chk_Oct_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Oct.CheckedChanged
        If Chk_Oct.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    Private Sub Chk_Nov_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Nov.CheckedChanged
        If Chk_Nov.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dec closes Q3. Toggled by Chk_SelectQ3 together with Oct and Nov, and its counting is the
    ''' same as April's.
    ''' </summary>
    Private Sub Chk_Dec_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Dec.CheckedChanged
        If Chk_Dec.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    Private Sub Chk_Jan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Jan.CheckedChanged
        If Chk_Jan.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    Private Sub Chk_Feb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Feb.CheckedChanged
        If Chk_Feb.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mar is the last month of the April-start year and belongs to Q4 with Jan and Feb. Select-all
    ''' and Chk_SelectQ4 both change it through this handler, so the count stays in step.
    ''' </summary>
    Private Sub Chk_Mar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Mar.CheckedChanged
        If Chk_Mar.Checked = True Then
            checked_count = checked_count + 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        Else
            checked_count = checked_count - 1
            If checked_count > 1 Then
                Me.Chk_AppendFiles.Visible = True
                Me.Chk_Consolidate.Visible = True
            Else
                Me.Chk_AppendFiles.Visible = False
                Me.Chk_Consolidate.Visible = False
            End If
        End If
    End Sub
End Class
