' Prepares the results form: one handler makes the "Default" chart area flat and zoomable by mouse
' selection, and LoadClassify fills and configures the result grid. LoadClassify reads shared
' settings from GlobalVariable1 (the analysis name in GFName plus option strings) to decide which
' tab pages stay, binds DataGridView1 to the first table of cDs, and enables the Extract and
' Sampling menus. If binding fails or the result has no rows, it ends the progress bar, closes the
' form and returns early, so the later steps run only on a bound, non-empty grid. cDs must already
' hold its result table when LoadClassify is called.
Imports System.Windows.Forms.DataVisualization.Charting
Imports T_CAAT.ExtensionMethods

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    Private Sub CmdMagnify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMagnify.Click
        ' 3D is switched off first so the zoom and cursor settings below act on a flat area.
        Chart1.ChartAreas("Default").Area3DStyle.Enable3D = False

        Chart1.ChartAreas("Default").CursorX.IsUserSelectionEnabled = True
        Chart1.ChartAreas("Default").CursorY.IsUserSelectionEnabled = True

        Chart1.ChartAreas("Default").CursorX.Position = 4.0
        Chart1.ChartAreas("Default").CursorY.Position = 4.0
        Chart1.ChartAreas("Default").AxisX.ScrollBar.IsPositionedInside = True
        Chart1.ChartAreas("Default").AxisY.ScrollBar.IsPositionedInside = True

        Chart1.ChartAreas("Default").AxisX.ScaleView.Zoomable = True
        Chart1.ChartAreas("Default").AxisY.ScaleView.Zoomable = True

        ' With ResetZoom, the scrollbar button returns each axis to its full range after the user
        ' has zoomed.
        Chart1.ChartAreas("Default").AxisX.ScrollBar.ButtonStyle = ScrollBarButtonStyles.ResetZoom
        Chart1.ChartAreas("Default").AxisY.ScrollBar.ButtonStyle = ScrollBarButtonStyles.ResetZoom

        ' AutoScroll lets the view scroll when a selection is dragged past the visible range.
        Chart1.ChartAreas("Default").CursorX.AutoScroll = True
        Chart1.ChartAreas("Default").CursorY.AutoScroll = True
    End Sub
    Public Sub LoadClassify()
        ' The filter extender is detached and not reattached here; filtering comes from the grid's
        ' own AutoFilter, set further down.
        Me.DataGridFilterExtender1.DataGridView = Nothing
        Me.Cursor = Cursors.Default

        GlobalVariable1.Stylize(Me)
        ' Called again after binding, so the settings apply both before and after the columns
        ' exist.
        ResultDataGridViewSettings()
        Me.Size = New Size(800, 600)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        Me.StartPosition = FormStartPosition.CenterParent

        Try
            ' The third tab page is always removed. Any error here, such as too few pages, goes to
            ' the outer Catch, which closes the form.
            Me.TabControl1.TabPages.RemoveAt(2)
            Try
                ' After the removal above, index 1 is the second page. For example, pages [0,1,2]
                ' become [0,1], and RemoveAt(1) leaves only the first. The second page is kept
                ' only for the listed analyses, and even then it is dropped for TopLastRecord(s)
                ' unless the option is "Summary", for Outliers unless "Times", and for ListToFind
                ' unless "WeekDay" or "Day". Errors here are swallowed so that loading continues.
                If GlobalVariable1.GFName = "SNumeric" Or GlobalVariable1.GFName = "SCharacter" Or GlobalVariable1.GFName = "SDate" Or GlobalVariable1.GFName = "SKeyfield" _
                   Or GlobalVariable1.GFName = "QuickSummarise" Or GlobalVariable1.GFName = "KeySummarise" Or GlobalVariable1.GFName = "Count" Or GlobalVariable1.GFName = "Total" _
                   Or GlobalVariable1.GFName = "Classify" Or GlobalVariable1.GFName = "Aging" Or GlobalVariable1.GFName = "TopLastRecord" Or GlobalVariable1.GFName = "TopLastRecords" _
                   Or GlobalVariable1.GFName = "SummarizeDuplicatesSingle" Or GlobalVariable1.GFName = "Duplicates In Same Rows" Or GlobalVariable1.GFName = "Outliers" Or GlobalVariable1.GFName = "MVF" Or GlobalVariable1.GFName = "RSF" Or GlobalVariable1.GFName = "MIS" Or GlobalVariable1.GFName = "Benfords Law" Or GlobalVariable1.GFName = "AuthenticationCheck" Or GlobalVariable1.GFName = "AnalyticalReview" Or GlobalVariable1.GFName = "ListToFind" Or GlobalVariable1.GFName = "SoundEx" Then
                    If GlobalVariable1.GFName = "TopLastRecord" Then
                        If GlobalVariable1.gCFTopLastOptions <> "Summary" Then
                            Me.TabControl1.TabPages.RemoveAt(1)
                        End If
                    End If
                    If GlobalVariable1.GFName = "TopLastRecords" Then
                        If GlobalVariable1.gCFTopLastOptions <> "Summary" Then
                            Me.TabControl1.TabPages.RemoveAt(1)
                        End If
                    End If

                    If GlobalVariable1.GFName = "Outliers" Then
                        If GlobalVariable1.gReIncrVal <> "Times" Then
                            Me.TabControl1.TabPages.RemoveAt(1)
                        End If
                    End If

                    If GlobalVariable1.GFName = "ListToFind" Then
                        If GlobalVariable1.gReIncrVal <> "WeekDay" And GlobalVariable1.gReIncrVal <> "Day" Then
                            Me.TabControl1.TabPages.RemoveAt(1)
                        End If
                    End If
                Else
                    Me.TabControl1.TabPages.RemoveAt(1)
                End If
            Catch ex As Exception

            End Try

            Me.DataGridView1.DoubleBuffered(True)
            Try
                ' If binding to the default view fails, fill weights are lowered and binding is
                ' retried once. If the retry also fails, the first error's message is logged and
                ' the form closes.
                DataGridView1.DataSource = cDs.Tables(0).DefaultView
            Catch Ex As Exception
                Try
                    For Each column In Me.DataGridView1.Columns
                        ' Late-bound through an Object loop variable. Weight 1 keeps the total
                        ' fill weight small, because DataGridView rejects a total above 65535.
                        column.fillweight = 1
                    Next

                    DataGridView1.DataSource = cDs.Tables(0).DefaultView
                Catch ex1 As Exception
                    Console.WriteLine(Ex.Message)
                    EndProgressBar()
                    Try
                        Me.Close()
                    Catch

                    End Try

                    GC.Collect()
                    Exit Sub
                End Try

            End Try

            ' Hides the columns at positions 1 and 2. Fewer than three columns would throw into
            ' the outer Catch and close the form.
            If GlobalVariable1.GFName = "MIS" And GlobalVariable1.gReIncrVal = "WeekOfYear" Then
                DataGridView1.Columns(1).Visible = False
                DataGridView1.Columns(2).Visible = False
            End If

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            EndProgressBar()
            Try
                Me.Close()
            Catch

            End Try

            GC.Collect()
            Exit Sub

        End Try

        ' Applied again now that the bound columns exist.
        ResultDataGridViewSettings()

        ' TotalRec is set from the bound row count before the status is updated.
        TotalRec = DataGridView1.RowCount
        UpDateMyStatus()
        DataGridView1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        DataGridView1.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)

        ' An empty result ends the load here, so the menus, formats and title below are never set
        ' for it.
        If DataGridView1.RowCount = 0 Then
            MessageBox.Show("No Records", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Try
                Me.Close()
            Catch

            End Try
            GC.Collect()
            Exit Sub
        End If

        DataGridView1.AutoResizeColumnHeadersHeight()
        DataGridView1.AllowUserToResizeRows = True

        DataGridView1.AutoFilter = True
        Me.Ribbon1.Visible = True

        Dim column2 As DataGridViewColumn
        For Each column2 In Me.DataGridView1.Columns
            ' The name match ignores case. With # placeholders, 1234.5 shows as "1234.5" and 0.25
            ' as ".25", at most three decimals.
            If LCase(column2.Name) = "range" Then
                Try
                    Me.DataGridView1.Columns(column2.Index).DefaultCellStyle.Format = "#########.###"
                Catch
                End Try
            End If

        Next

        ' Sampling actions are enabled only for these three analyses and disabled for every other
        ' one.
        If GFName = "StraRandomNumeric" Or GlobalVariable1.GFName = "SRSDate" Or GFName = "SRSCharacter" Then
            RP_Sampling.Enabled = True
            MenuSampling.Enabled = True
        Else
            RP_Sampling.Enabled = False
            MenuSampling.Enabled = False
        End If

        Me.Text = GlobalVariable1.ResultFormName & " Results"

        ' In demo mode a notice is added to the title.
        If GlobalVariable1.gREeCAATDemo = True Then
            Me.Text = Me.Text & " (Demo Version - Results are shown for First 5000 Records Only)"
        End If

        If GFName = "CompareFiles" Or GlobalVariable1.GFName = "JoinAndCompute2Files" Or GlobalVariable1.GFName = "JoinAndComputeMultipleFiles" Then
        End If

        Try
            ' Extract is first enabled for the summary-type analyses and then disabled for some of
            ' their sub-options: SoundEx unless gRePeriodType is "Default_Appr_Dup_Sum",
            ' TopLastRecord(s) unless "Summary", Duplicates In Same Rows unless "Summary", and
            ' SameSimilarity when "Details". Every other analysis has it disabled.
            If GFName = "SummarizeDuplicatesSingle" Or GFName = "SummariseDuplicates" Or GFName = "Total" Or GFName = "Count" Or GFName = "KeySummarise" _
                  Or GFName = "QuickSummarise" Or GFName = "MIS" Or GFName = "Aging" Or GFName = "Aging_TwoFld" Or GFName = "SDate" Or GFName = "SCharacter" Or GFName = "SNumeric" Or GFName = "SKeyfield" _
                  Or GFName = "Classify" Or GFName = "TopLastRecord" Or GFName = "TopLastRecords" Or GFName = "MVF" Or GFName = "RSF" _
                  Or GFName = "Duplicates In Same Rows" Or GFName = "SameSimilarity" Or GFName = "SoundEx" Or GFName = "Compute_Compare" Then
                Mnu_Extract.Enabled = True
                If GFName = "SoundEx" Then
                    If GlobalVariable1.gRePeriodType <> "Default_Appr_Dup_Sum" Then
                        Mnu_Extract.Enabled = False
                    End If
                End If
                If GFName = "TopLastRecord" Then
                    If GlobalVariable1.gCFTopLastOptions <> "Summary" Then
                        Mnu_Extract.Enabled = False
                    End If
                End If
                If GFName = "TopLastRecords" Then
                    If GlobalVariable1.gCFTopLastOptions <> "Summary" Then
                        Mnu_Extract.Enabled = False
                    End If
                End If

                If GFName = "Duplicates In Same Rows" Then
                    If GlobalVariable1.gRePeriodType <> "Summary" Then
                        Mnu_Extract.Enabled = False
                    End If
                End If

                If GFName = "SameSimilarity" And GlobalVariable1.gRePeriodType = "Details" Then
                    Mnu_Extract.Enabled = False
                End If
            Else
                Mnu_Extract.Enabled = False
            End If

        Catch ex As Exception

        End Try


        Me.BringToFront()

        Me.Activate()
        ' The quoted spaces are literal, giving a two-digit day, abbreviated month name and
        ' four-digit year separated by spaces.
        DateSettings("dd' 'MMM' 'yyyy")

        If GFName = "XML-Parser" Then
            ' Right-aligns the columns at positions 4 and 5, so this needs at least six columns.
            ' No Try guards these two lines.
            DataGridView1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridView1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Try
            Catch ex As Exception

            End Try


        End If

    End Sub
End Class
