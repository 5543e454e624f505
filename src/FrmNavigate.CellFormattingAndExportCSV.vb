' Shows analysis results in DataGridView1 and saves them to disk. Cell formatting rewrites zero
' values in tagged columns as "0", and sets a drill-down tooltip and hand cursor depending on the
' current GFName and its detail-option globals. Binding attaches the filter extender to the grid,
' scrolling widens columns to fit, and two menu items switch how column filters combine. Save As
' reads the chosen name and extension from GlobalVariable1 after its dialog closes, then ExportCSV
' writes the first table of GlobalVariable1.cDs, leaving out any column named sc_no.
Imports System.IO
Imports GridViewExtensions
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting

        ' Only columns tagged "N" or "c" get the zero rewrite: DBNull is left alone, and a value
        ' equal to 0 (such as 0.00) is replaced by the text "0". A value that can't be compared
        ' with 0 throws, and the message only goes to the console, so formatting carries on.
        If DataGridView1.Columns(e.ColumnIndex).Tag = "N" Or DataGridView1.Columns(e.ColumnIndex).Tag = "c" Then
            Try


                If IsDBNull(e.Value) Then
                ElseIf e.Value = 0 Then
                    e.Value = "0"
                End If

            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try

        End If

        ' Each name in this list marks a result grid whose cells may offer drill-down. The inner
        ' branches below turn that off for the detail views.
        If GFName = "SummarizeDuplicatesSingle" Or GFName = "SummariseDuplicates" Or GFName = "Total" Or GFName = "Count" Or
            GFName = "KeySummarise" Or GFName = "QuickSummarise" Or GFName = "MIS" Or GFName = "Aging" Or GFName = "SDate" Or
             GFName = "SCharacter" Or GFName = "SNumeric" Or GFName = "SKeyfield" Or GFName = "Classify" Or GFName = "MVF" Or
            GFName = "RSF" Or GFName = "TopLastRecord" Or GFName = "Duplicates In Same Rows" Or GFName = "SameSimilarity" Or
            GFName = "Consolidate Report" Or GFName = "Benfords Law" Then

            ' The empty branches set neither tooltip nor cursor, so in these detail views a cell
            ' keeps whatever it already had.
            If GFName = "Duplicates In Same Rows" And gRePeriodType = "Details" Then

            ElseIf GFName = "TopLastRecord" And gCFTopLastOptions = "Details" Then

            ElseIf GFName = "TopLastRecords" And gCFTopLastOptions = "Details" Then
            ElseIf GFName = "Aging" And gReintFld = "details" Then
            ElseIf GFName = "SameSimilarity" And gRePeriodType = "Details" Then

            ElseIf GFName = "Consolidate Report" And gRePeriodType = "Details" Then

            ElseIf GFName = "SoundEx" And gRePeriodType = "Default_Appr_Dup_Sum" Then

            Else
                DataGridView1.Item(e.ColumnIndex, e.RowIndex).ToolTipText = "Double Click the Cell to Drill Down"
                ' The cursor belongs to the whole form, so the last cell formatted decides the
                ' pointer, not the cell under the mouse.
                Me.Cursor = Cursors.Hand
            End If


        Else
            ' For every other function, each formatted cell loses its tooltip and the pointer goes
            ' back to the default.
            DataGridView1.Item(e.ColumnIndex, e.RowIndex).ToolTipText = String.Empty
            Me.Cursor = Cursors.Default
        End If

        ' Columns 1 and 2 are styled like links, so the grid needs at least three columns here or
        ' the indexing throws.
        If GFName = "CompareFiles" Then
            DataGridView1.Columns(1).DefaultCellStyle.Font = New System.Drawing.Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Underline)
            DataGridView1.Columns(1).DefaultCellStyle.ForeColor = Color.Blue
            DataGridView1.Columns(2).DefaultCellStyle.Font = New System.Drawing.Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Underline)
            DataGridView1.Columns(2).DefaultCellStyle.ForeColor = Color.Blue
        End If
    End Sub

    Private Sub DataGridView1_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridView1.DataBindingComplete
        ' This runs after every bind, so the filter extender is attached again to the grid with
        ' its current columns.
        DataGridFilterExtender1.DataGridView = DataGridView1
    End Sub
    Private Sub DataGridView1_Scroll(sender As Object, e As ScrollEventArgs) Handles DataGridView1.Scroll
        ' Automatic sizing is switched off first so the loop can set Width by hand. Columns only
        ' grow, never shrink: width 80 with preferred 120 becomes 120, while preferred 60 stays at
        ' 80.
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        For Each ColmnIndex As DataGridViewColumn In DataGridView1.Columns
            If ColmnIndex.GetPreferredWidth(DataGridViewAutoSizeColumnMode.DisplayedCells, True) > ColmnIndex.Width Then
                ColmnIndex.Width = ColmnIndex.GetPreferredWidth(DataGridViewAutoSizeColumnMode.DisplayedCells, True)
            End If

        Next
    End Sub

    Private Sub UpDateMyStatus()
        Try
            Me.DataGridFilterExtender1.FilterTextVisible = False
            ' With 25 rows shown out of TotalRec = 400, the label reads "25/400 Records
            ' Condition : " followed by gReCondtoDisp. Any error is swallowed silently.
            Me.lblRecords.Text = DataGridView1.RowCount & "/" & TotalRec & " Records" & "     Condition : " & gReCondtoDisp & ""

        Catch ex As Exception
        End Try
    End Sub


    Private Sub Mnu_AndOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mnu_AndOptions.Click
        ' Column filters are combined with And here, and with Or in the handler below.
        DataGridFilterExtender1.Operator = LogicalOperators.And

    End Sub

    Private Sub Mnu_OROptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mnu_OROptions.Click
        DataGridFilterExtender1.Operator = LogicalOperators.Or

    End Sub


    Private Sub MenuSaveAs_Click(sender As Object, e As EventArgs) Handles MenuSaveAs.Click
        ' TopMost is cleared so the modal Save As dialog can appear above this form.
        Me.TopMost = False
        Dim _FrmSaveAs As New FrmSaveAs
        _FrmSaveAs.ShowDialog()
        ' FrmSaveAs returns its choice through these GlobalVariable1 fields, so they are read only
        ' after ShowDialog returns.
        Dim vSavaasName As String = GlobalVariable1.SavaAsFilename
        Dim vSaveAsExt As String = GlobalVariable1.SaveAsFileExt
        ' Cancel leaves the file name empty, and nothing is exported.
        If vSavaasName = "" Then Exit Sub
        ' The extension "txt" (any case) gives tab-delimited output, and any other extension gives
        ' commas. An export failure is reported in an error message instead of the success message.
        If LCase(vSaveAsExt) = "txt" Then
            Try
                ' Then call the function to do the actual writing to the disk.
                ExportCSV(GlobalVariable1.cDs.Tables(0).AsDataView.Table, GlobalVariable1.SavaAsFilename, vbTab)
                MessageBox.Show("File Saved Successfully", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            Try
                ' Then call the function to do the actual writing to the disk.
                ExportCSV(GlobalVariable1.cDs.Tables(0).AsDataView.Table, GlobalVariable1.SavaAsFilename, ",")
                MessageBox.Show("File Saved Successfully", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub
    Sub ExportCSV(ByVal Table As DataTable, ByVal Location As String, Optional ByVal Delemeter As String = ",")
        ' StreamWriter on a path creates the file or overwrites an existing one, and uses UTF-8 by
        ' default.
        Using _StreamWriter As New System.IO.StreamWriter(Location)
            'Process column names
            For Each Column As DataColumn In Table.Columns
                If LCase(Column.ColumnName) = "sc_no" Then

                Else
                    _StreamWriter.Write(Column.ColumnName.ToString())

                    ' Whether a delimiter follows is decided by the column's ordinal among all
                    ' columns, including skipped ones.
                    If Column.Ordinal + 1 < Table.Columns.Count Then
                        _StreamWriter.Write(Delemeter)
                    End If
                End If
            Next
            _StreamWriter.WriteLine()

            ' Each row becomes one line, with fields in column order under the same rules as the
            ' header.
            For Each Row As DataRow In Table.Rows
                For Each Field As DataColumn In Table.Columns
                    If LCase(Field.ColumnName) = "sc_no" Then

                    Else
                        ' Dates are written as a two-digit day, the full month name and a
                        ' four-digit year. Only values holding a carriage return, the delimiter or a
                        ' double quote are quoted (inner quotes doubled), and everything else is
                        ' written unquoted.
                        If Row(Field).GetType Is GetType(DateTime) Then
                            ' 5 March 2024 is written as "05 March 2024", with the month name
                            ' taken from the current culture.
                            _StreamWriter.Write(CDate(Row(Field)).ToString("dd MMMM yyyy"))
                        Else
                            Dim resultstring As String
                            resultstring = Row(Field).ToString()
                            ' check for new line chars
                            If resultstring.Contains(Chr(13)) Or (Delemeter <> "" AndAlso resultstring.Contains(Delemeter)) Or resultstring.Contains("""") Then
                                _StreamWriter.Write("""" + resultstring.Replace("""", """""") + """")
                            Else
                                _StreamWriter.Write(Row(Field).ToString())
                            End If

                        End If

                        If Field.Ordinal + 1 < Table.Columns.Count Then
                            _StreamWriter.Write(Delemeter)
                        End If
                    End If
                Next
                _StreamWriter.WriteLine()
            Next
            _StreamWriter.Close()
        End Using
    End Sub


End Class
