' Menu, clipboard, number and date formatting, print, extract and chart handlers for the grid
' form, all working on DataGridView1 and on the results table in GlobalVariable1.cDs. Formatting
' handlers pick grid columns by their Tag ("D" for dates, "N" or "c" for numbers) and rewrite each
' column's DefaultCellStyle.Format. Printing is split in two: SetupThePrinting builds
' MyDataGridViewPrinter with a header text, and the PrintPage handler then asks that printer for
' one page at a time. Extract copies the results table into GlobalVariable1.Ds_Export and closes
' the form. Selecting the second tab rebuilds Chart1 through ChartInitialize before
' ModifyChartView runs.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Data
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.DataVisualization

Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a 1-based column number into a spreadsheet-style letter name, valid from 1 ("A") to
    ''' 702 ("ZZ"); anything outside returns "-". Example: 28 becomes 27, 27 \ 26 = 1 gives "A" and
    ''' 27 Mod 26 = 1 gives "B", so the result is "AB"; 702 becomes 701, giving "ZZ".
    ''' </summary>
    Private Function ConvertToLetter(ByVal num As Integer) As String
        num = num - 1
        If (num < 0 Or num >= 702) Then
            Return "-"
        End If

        If num < 26 Then
            Return Chr(num + Asc("A"c))
        Else
            ' Two letters: the quotient picks the first letter offset by one (1 = "A"), the
            ' remainder the second.
            Return Chr((num \ 26) + Asc("A"c) - 1) & Chr((num Mod 26) + Asc("A"c))
        End If
    End Function
    ''' <summary>
    ''' Releases a COM object's runtime wrapper and forces a garbage collection, whether or not the
    ''' release threw.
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
    ''' Copies the entire grid, not just the user's selection, to the clipboard, then clears the
    ''' selection.
    ''' </summary>
    Private Sub MenuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCopy.Click
        Try
            GlobalVariable1.STartProgressBar()
            DataGridView1.SelectAll()
            Dim dataObj As DataObject = DataGridView1.GetClipboardContent
            ' True keeps the data on the clipboard after the application exits.
            Clipboard.SetDataObject(dataObj, True)
            DataGridView1.ClearSelection()
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Ends the progress bar on failure too, so it does not stay running after the error
            ' message.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the grid to multi-row full-row selection and selects every row, with sorting turned
    ''' off while the selection mode changes.
    ''' </summary>
    Private Sub MenuSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSelectAll.Click
        '' HERE WE SET TO NOT SORTABLE ''
        For Each column As DataGridViewColumn In DataGridView1.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridView1.MultiSelect = True
        DataGridView1.SelectAll()

        '' HERE WE SET BACK TO AUTO ''
        For Each column As DataGridViewColumn In DataGridView1.Columns
            ' Sorting is restored here; the second SelectAll below runs after this restore so all
            ' rows end up selected.
            column.SortMode = DataGridViewColumnSortMode.Automatic
        Next

        DataGridView1.SelectAll()
    End Sub

    ''' <summary>
    ''' The number passed is the count of decimal places NumericSettings applies (0, 1 or 2); the
    ''' Boolean turns on thousands grouping.
    ''' </summary>
    Private Sub MnuDecimal0_Click(sender As Object, e As EventArgs) Handles MnuDecimal0.Click
        NumericSettings(0, False)
    End Sub

    Private Sub MnuDecimal0Comma_Click(sender As Object, e As EventArgs) Handles MnuDecimal0Comma.Click
        NumericSettings(0, True)
    End Sub

    Private Sub MnuDecimal2_Click(sender As Object, e As EventArgs) Handles MnuDecimal2.Click
        NumericSettings(1, False)
    End Sub

    Private Sub MnuDecimal2Comma_Click(sender As Object, e As EventArgs) Handles MnuDecimal2Comma.Click
        NumericSettings(1, True)
    End Sub

    Private Sub MnuDecimal3_Click(sender As Object, e As EventArgs) Handles MnuDecimal3.Click
        NumericSettings(2, False)
    End Sub

    Private Sub MnuDecimal3Comma_Click(sender As Object, e As EventArgs) Handles MnuDecimal3Comma.Click
        NumericSettings(2, True)
    End Sub

    ''' <summary>
    ''' Each literal separator is quoted so the grid shows it as written instead of the culture's
    ''' date separator.
    ''' </summary>
    Private Sub MnuDate1_Click(sender As Object, e As EventArgs) Handles MnuDate1.Click
        DateSettings("dd' 'MMM' 'yyyy")
    End Sub

    Private Sub MnuDate2_Click(sender As Object, e As EventArgs) Handles MnuDate2.Click
        DateSettings("dd'-'MM'-'yyyy")
    End Sub

    Private Sub MnuDate3_Click(sender As Object, e As EventArgs) Handles MnuDate3.Click
        DateSettings("MM'-'dd'-'yyyy")
    End Sub

    Private Sub MnuDate4_Click(sender As Object, e As EventArgs) Handles MnuDate4.Click
        DateSettings("dd'/'MM'/'yyyy")
    End Sub

    ''' <summary>
    ''' Applies a custom date format to every column tagged "D"; other columns are untouched.
    ''' </summary>
    Private Sub DateSettings(ByVal DateFormat As String)
        For Each col As DataGridViewColumn In DataGridView1.Columns
            If col.Tag = "D" Then
                DataGridView1.Columns(col.Index).DefaultCellStyle.Format = DateFormat
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets a custom number format on every column tagged "N" or "c". DecimalPlaces 0, 1 or 2 gives
    ''' that many "#" after the point; any other value leaves the format unchanged.
    ''' </summary>
    Private Sub NumericSettings(ByVal DecimalPlaces As Single, ByVal ThouSep As Boolean)
        For Each col As DataGridViewColumn In DataGridView1.Columns
            If col.Tag = "N" Or col.Tag = "c" Then
                Select Case DecimalPlaces
                    Case 0
                        If ThouSep = False Then
                            DataGridView1.Columns(col.Index).DefaultCellStyle.Format = "#########"
                        Else
                            ' Any comma between digit placeholders turns on grouping by the
                            ' culture's group sizes, so the comma layout written here is not
                            ' copied literally into the output.
                            DataGridView1.Columns(col.Index).DefaultCellStyle.Format = "##,##,##,###"
                        End If

                    Case 1
                        If ThouSep = False Then
                            DataGridView1.Columns(col.Index).DefaultCellStyle.Format = "#########.#"
                        Else
                            DataGridView1.Columns(col.Index).DefaultCellStyle.Format = "##,##,##,###.#"
                        End If

                    Case 2
                        If ThouSep = False Then
                            DataGridView1.Columns(col.Index).DefaultCellStyle.Format = "#########.##"
                        Else
                            DataGridView1.Columns(col.Index).DefaultCellStyle.Format = "##,##,##,###.##"
                        End If

                End Select
            End If

        Next
    End Sub

    ''' <summary>
    ''' Opens the help file named in GlobalVariable1.gReHelpFile at its table of contents; any error
    ''' is swallowed so the form stays open.
    ''' </summary>
    Private Sub MenuHelpContents_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Help.ShowHelp(Me, GlobalVariable1.gReHelpFile, HelpNavigator.TableOfContents, "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same help file, opened at its index.
    ''' </summary>
    Private Sub MenuHelpIndex_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Help.ShowHelp(Me, GlobalVariable1.gReHelpFile, HelpNavigator.Index, "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same help file, opened at its search page.
    ''' </summary>
    Private Sub MenuHelpSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Help.ShowHelp(Me, GlobalVariable1.gReHelpFile, HelpNavigator.Find, "")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MenuFAQ_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens the FAQ page with the system's default handler for the address.
        Process.Start("http://www.vendor.example/product/faq.html")
    End Sub

    Private Sub MenuSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Process.Start("http://www.vendor.example/product/online.html")
    End Sub

    Private Sub MenuFeedBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Process.Start("http://www.vendor.example/product/feedback.html")
    End Sub

    Private Sub MenuContactUs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Process.Start("http://www.vendor.example/product/contact.html")
    End Sub

    Private Sub MenuAboutUs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub



    ''' <summary>
    ''' Closing with DialogResult None reports no result to a caller that opened the form as a
    ''' dialog.
    ''' </summary>
    Private Sub MenuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClose.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Close()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' TopMost is cleared first so the preview window can come up above this form.
    ''' </summary>
    Private Sub Mnu_Print_Click(sender As Object, e As EventArgs) Handles Mnu_Print.Click
        Me.TopMost = False
        If SetupThePrinting() Then

            Dim MyPrintPreviewDialog As New PrintPreviewDialog

            MyPrintPreviewDialog.Document = MyPrintDocument

            ' The preview draws pages through the MyPrintDocument PrintPage handler below.
            MyPrintPreviewDialog.ShowDialog()
            MyPrintPreviewDialog.Dispose()

        End If
    End Sub
    ''' <summary>
    ''' Called once per page; MyDataGridViewPrinter keeps its own position between calls, so it must
    ''' have been created by SetupThePrinting first.
    ''' </summary>
    Private Sub MyPrintDocument_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyPrintDocument.PrintPage

        ' if more lines print exist, print another page
        Dim more As Boolean
        more = MyDataGridViewPrinter.DrawDataGridView(e.Graphics)

        ' HasMorePages is False unless set, so printing stops on the first page where the printer
        ' reports no rows left.
        If more = True Then

            e.HasMorePages = True

        End If

    End Sub

    ''' <summary>
    ''' Prepares MyPrintDocument and a new MyDataGridViewPrinter for the grid. The PrintDialog is
    ''' configured but not shown here; only its PrinterSettings are used. Always returns True.
    ''' </summary>
    Private Function SetupThePrinting() As Boolean

        Dim MyPrintDialog As PrintDialog = New PrintDialog()
        MyPrintDialog.AllowCurrentPage = False
        MyPrintDialog.AllowPrintToFile = False
        MyPrintDialog.AllowSelection = False
        MyPrintDialog.AllowSomePages = False
        MyPrintDialog.PrintToFile = False
        MyPrintDialog.ShowHelp = False
        MyPrintDialog.ShowNetwork = False


        ' The workbook name is the last backslash-separated part of GlobalVariable1.s, e.g.
        ' "C:\data\Sales.xlsx" gives "Sales.xlsx".
        Dim s1() As String = GlobalVariable1.s.Split("\"c)
        Dim Printtext As String
        ' With no organization name the report has no header text at all, not even the workbook,
        ' sheet or function lines.
        If String.IsNullOrEmpty(GlobalVariable1.gReOrganizationName) Then
            Printtext = Nothing
        Else
            ' The sheet name loses trailing "$" characters, e.g. "Sheet1$" prints as "Sheet1"; Now
            ' stamps the time the print was set up.
            Printtext = vbCrLf & vbCrLf & "Company Name   : " & GlobalVariable1.gReOrganizationName & _
               "  " & vbCrLf & "Company Address: " & GlobalVariable1.gReOrganizationAddress & " " & vbCrLf & "Workbook Name  : " & s1(s1.Length - 1) & _
             "  " & vbCrLf & "WorkSheet Name : " & GlobalVariable1.tabname.TrimEnd("$"c) & vbCrLf & "Function Name  : " & GlobalVariable1.GFName & "      " & vbCrLf & "Performed On   : " & Now & vbCrLf & vbCrLf & vbCrLf
        End If

        MyPrintDocument.PrinterSettings = MyPrintDialog.PrinterSettings
        MyPrintDocument.DefaultPageSettings = MyPrintDialog.PrinterSettings.DefaultPageSettings
        ' Margins are in hundredths of an inch, so 40 is 0.4 inch on every side.
        MyPrintDocument.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins(40, 40, 40, 40)

        'Initialize class
        MyDataGridViewPrinter = New Report_DataGridViewPrinter(DataGridView1, MyPrintDocument, False, True, Printtext, New Font("Tahoma", 10, FontStyle.Regular, GraphicsUnit.Point), Color.Blue, True)
        Return True
    End Function

    ''' <summary>
    ''' Exports only for the listed GFName values; for any other function the form stays open and
    ''' only the progress bar starts and ends.
    ''' </summary>
    Private Sub Mnu_Extract_Click(sender As Object, e As EventArgs) Handles Mnu_Extract.Click
        GlobalVariable1.STartProgressBar()
        If GlobalVariable1.GFName = "SummarizeDuplicatesSingle" Or GlobalVariable1.GFName = "SummariseDuplicates" Or GlobalVariable1.GFName = "Total" Or _
           GlobalVariable1.GFName = "Count" Or GlobalVariable1.GFName = "KeySummarise" Or GlobalVariable1.GFName = "QuickSummarise" Or GlobalVariable1.GFName = "MIS" Or _
           GlobalVariable1.GFName = "Aging" Or GlobalVariable1.GFName = "Aging_TwoFld" Or GlobalVariable1.GFName = "SDate" Or GlobalVariable1.GFName = "SCharacter" Or _
           GlobalVariable1.GFName = "SNumeric" Or GlobalVariable1.GFName = "SKeyfield" Or GlobalVariable1.GFName = "Classify" Or GlobalVariable1.GFName = "TopLastRecord" Or _
           GlobalVariable1.GFName = "TopLastRecords" Or GlobalVariable1.GFName = "MVF" Or GlobalVariable1.GFName = "RSF" Or _
            GlobalVariable1.GFName = "Duplicates In Same Rows" Or GlobalVariable1.GFName = "SoundEx" Or GlobalVariable1.GFName = "ListToFind" Or GlobalVariable1.GFName = "Compute_Compare" Or _
           GlobalVariable1.GFName = "SameSimilarity" Then
            GlobalVariable1.Ds_Export = New DataTable
            ' Ds_Export refers to the first results table itself, so later changes to
            ' cDs.Tables(0) show up in the export.
            GlobalVariable1.Ds_Export = GlobalVariable1.cDs.Tables(0)
            Me.Hide()
            DataGridView1.Refresh()
            ' Grid filters are cleared before the form closes, with the form hidden while the grid
            ' refreshes.
            DataGridFilterExtender1.ClearFilters()
            MyBase.Show()
            Me.Close()
            ' Runs after Close so the menu state is updated once the form is gone.
            GlobalVariable1.EnableDisableMenuAfterExcelView()
        End If
        GlobalVariable1.EndProgressBar()

    End Sub

    ''' <summary>
    ''' The same export-and-close sequence as Mnu_Extract, with no check on GFName.
    ''' </summary>
    Private Sub ClickOnExtractButton()
        GlobalVariable1.Ds_Export = New DataTable
        GlobalVariable1.Ds_Export = GlobalVariable1.cDs.Tables(0)

        Me.Hide()
        DataGridView1.Refresh()
        DataGridFilterExtender1.ClearFilters()
        MyBase.Show()

        Me.Close()
        GlobalVariable1.EnableDisableMenuAfterExcelView()
    End Sub

    ''' <summary>
    ''' Only the second tab (index 1) does anything: it rebuilds the chart unless the function is
    ''' "Time" or "Trend".
    ''' </summary>
    Private Sub TabControl1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TabControl1.MouseClick
        If TabControl1.SelectedIndex = 0 Then

        ElseIf TabControl1.SelectedIndex = 1 Then
            If GlobalVariable1.GFName = "Time" Or GlobalVariable1.GFName = "Trend" Then
                Return
            End If
            ' Charting needs at least two columns in the results table; otherwise a message box is
            ' shown instead.
            If GlobalVariable1.cDs.Tables(0).Columns.Count >= 2 Then
                ChartInitialize()
                ModifyChartView()
            Else
                MessageBox.Show("", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Replaces Chart1 with a new chart bound to the results table's DefaultView, so the view's
    ''' current filter and sort decide which rows are charted. Errors are reported in a message box
    ''' and leave whatever chart state was reached.
    ''' </summary>
    Public Sub ChartInitialize()

        Try
            If Chart1 IsNot Nothing Then
                ' Clearing the old chart's titles detaches the shared title1 field before it is
                ' added to the new chart below.
                Chart1.Titles.Clear()
                Chart1.Dispose()
            End If
            Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart
            Chart1.Legends.Clear()
            Chart1.Series.Clear()
            Chart1.DataSource = GlobalVariable1.cDs.Tables(0).DefaultView
            ' Setting Parent places the new chart in the right-hand panel of SplitContainer1, and
            ' Dock fills that panel.
            Chart1.Parent = SplitContainer1.Panel2
            Chart1.Dock = DockStyle.Fill

            Dim chartArea1 As New ChartArea
            Dim legend1 As New Legend
            Dim series1 As New Series
            Dim series2 As New Series

            chartArea1.Area3DStyle.[Enable3D] = True
            chartArea1.Area3DStyle.Inclination = 15
            chartArea1.Area3DStyle.IsClustered = True
            chartArea1.Area3DStyle.IsRightAngleAxes = False
            chartArea1.Area3DStyle.Perspective = 10
            chartArea1.Area3DStyle.Rotation = 10
            chartArea1.Area3DStyle.WallWidth = 0
            ' Both series and the legend find this area by the name "Default", so these names must
            ' stay in step.
            chartArea1.Name = "Default"
            Chart1.ChartAreas.Add(chartArea1)

            legend1.BackColor = Color.Transparent
            ' The legend is built but hidden.
            legend1.Enabled = False
            legend1.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Bold)
            legend1.IsTextAutoFit = True
            legend1.Name = "Default"
            Chart1.Legends.Add(legend1)

            ' The first argument of FromArgb is alpha, so both series are partly transparent (220
            ' of 255).
            series1.BorderColor = Color.FromArgb(180, 26, 59, 105)
            series1.ChartArea = "Default"
            series1.Color = Color.FromArgb(220, 102, 0, 102)
            series1.Legend = "Default"
            series1.Name = "Series1"

            series2.BorderColor = Color.FromArgb(180, 26, 59, 105)
            series2.ChartArea = "Default"
            series2.Color = Color.FromArgb(220, 65, 140, 240)
            series2.Legend = "Default"
            series2.Name = "Series2"

            Chart1.Series.Add(series1)
            Chart1.Series.Add(series2)

            ' title1 is a form-level field reused on every rebuild; only its styling is set here,
            ' not its text.
            title1.Font = New Font("Trebuchet MS", 14.25!, FontStyle.Bold)
            title1.ForeColor = Color.FromArgb(26, 59, 105)
            title1.Name = "Title1"
            title1.ShadowColor = Color.FromArgb(32, 0, 0, 0)
            title1.ShadowOffset = 3

            Chart1.Titles.Add(title1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

End Class
