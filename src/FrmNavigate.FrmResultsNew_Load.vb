' Sets up the results form when its window handle is created. It applies theme and styling, then
' reads the analysis name in GlobalVariable1.GFName and its option strings to decide which tab
' pages, chart, sampling and extract commands apply. It binds the grid to the first table of
' GlobalVariable1.cDs. All state comes from GlobalVariable1, so those values and the dataset must
' be filled before the form is created. If binding fails or the result has no rows, the handler
' ends the progress bar, closes the form and returns early; otherwise it finishes column
' formatting and ends the progress bar.
Imports T_CAAT.ExtensionMethods
Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on HandleCreated rather than Load, so it fires as soon as the window handle exists.
    ''' Closing the form from here is how the early exits abandon an unusable result.
    ''' </summary>
    Private Sub FrmResultsNew_Load(sender As Object, e As EventArgs) Handles Me.HandleCreated

        Try
            If GlobalVariable1.Sampling_Status = True Then

            Else

            End If
        Catch ex As Exception

        End Try
        Try
            ' A missing or unreadable theme is ignored so the results still open with default
            ' colours.
            Load_Theme_Ini()
        Catch ex As Exception

        End Try
        DataGridFilterExtender1.DataGridView = Nothing
        Me.Cursor = Cursors.Default
        GlobalVariable1.Stylize(Me)
        ' Called once before binding and again after the data source is set, so the settings also
        ' reach the columns that binding creates.
        ResultDataGridViewSettings()
        Me.Size = New Size(800, 600)
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.StartPosition = FormStartPosition.CenterParent
        Try
            ' The chart menu is enabled only for the analyses listed here, and the nested checks
            ' below narrow that further. For example, TopLastRecords with gCFTopLastOptions
            ' "Details" ends with the chart disabled, and any analysis not in the list has it
            ' disabled outright.
            If GlobalVariable1.GFName = "SNumeric" Or GlobalVariable1.GFName = "SCharacter" Or GlobalVariable1.GFName = "SDate" Or
              GlobalVariable1.GFName = "QuickSummarise" Or GlobalVariable1.GFName = "KeySummarise" Or GlobalVariable1.GFName = "Count" Or
              GlobalVariable1.GFName = "Total" Or GlobalVariable1.GFName = "Classify" Or GlobalVariable1.GFName = "Aging" Or
              GlobalVariable1.GFName = "TopLastRecord" Or GlobalVariable1.GFName = "TopLastRecords" Or GlobalVariable1.GFName = "MVF" Or GlobalVariable1.GFName = "RSF" Or
              GlobalVariable1.GFName = "MIS" Or GlobalVariable1.GFName = "Benfords Law" Or GlobalVariable1.GFName = "ListToFind" Or
              GlobalVariable1.GFName = "SameSimilarity" Or GlobalVariable1.GFName = "SummarizeDuplicates" Then
                Mnu_Excel_Chart.Enabled = True
                If GlobalVariable1.GFName = "TopLastRecords" Then
                    If GlobalVariable1.gCFTopLastOptions = "Summary" Then
                        Mnu_Excel_Chart.Enabled = True
                    Else
                        Mnu_Excel_Chart.Enabled = False
                    End If
                End If
                If GlobalVariable1.GFName = "TopLastRecord" Then
                    If GlobalVariable1.gCFTopLastOptions = "Summary" Then
                        Mnu_Excel_Chart.Enabled = True
                    Else
                        Mnu_Excel_Chart.Enabled = False
                    End If
                End If
                If GlobalVariable1.GFName = "ListToFind" Then
                    ' ListToFind supports the chart only when its increment value is "WeekDay" or
                    ' "Day".
                    If GlobalVariable1.gReIncrVal = "WeekDay" Or GlobalVariable1.gReIncrVal = "Day" Then
                        Mnu_Excel_Chart.Enabled = True
                    Else
                        Mnu_Excel_Chart.Enabled = False
                    End If
                End If
                If GlobalVariable1.GFName = "SameSimilarity" Then
                    ' SameSimilarity supports the chart only when its period type is exactly
                    ' "Summary".
                    If GlobalVariable1.gRePeriodType = "Summary" Then
                        Mnu_Excel_Chart.Enabled = True
                    Else
                        Mnu_Excel_Chart.Enabled = False
                    End If
                End If
            Else
                Mnu_Excel_Chart.Enabled = False
            End If
        Catch ex As Exception

        End Try
        Try
            ' The third page is always removed first, so index 1 still refers to the same page in
            ' the checks below. If the control has fewer than three pages, this throws into the
            ' outer Catch, which closes the form.
            TabControl1.TabPages.RemoveAt(2)
            Try

                ' The page at index 1 is kept when the trend-chart flag is set or for the listed
                ' analyses, subject to the option checks below. For example, Outliers keeps it
                ' only when gReIncrVal is "Times", and every unlisted analysis loses it. Errors
                ' here are swallowed so binding still proceeds.
                If GlobalVariable1.TrendChartDisplayForm = True Or GlobalVariable1.GFName = "SNumeric" Or GlobalVariable1.GFName = "SCharacter" Or GlobalVariable1.GFName = "SDate" Or GlobalVariable1.GFName = "SKeyfield" Or
             GlobalVariable1.GFName = "QuickSummarise" Or GlobalVariable1.GFName = "KeySummarise" Or GlobalVariable1.GFName = "Count" Or
             GlobalVariable1.GFName = "Total" Or GlobalVariable1.GFName = "Classify" Or GlobalVariable1.GFName = "Aging" Or
             GlobalVariable1.GFName = "TopLastRecord" Or GlobalVariable1.GFName = "TopLastRecords" Or GlobalVariable1.GFName = "SummarizeDuplicatesSingle" Or
             GlobalVariable1.GFName = "Duplicates In Same Rows" Or GlobalVariable1.GFName = "Outliers" Or
             GlobalVariable1.GFName = "MVF" Or GlobalVariable1.GFName = "RSF" Or GlobalVariable1.GFName = "MIS" Or
             GlobalVariable1.GFName = "Benfords Law" Or GlobalVariable1.GFName = "AuthenticationCheck" Or GlobalVariable1.GFName = "AnalyticalReview" Or GlobalVariable1.GFName = "ListToFind" Or GlobalVariable1.GFName = "SoundEx" Then
                    If GlobalVariable1.GFName = "TopLastRecords" Then
                        If GlobalVariable1.gCFTopLastOptions = "Summary" Then

                        Else
                            TabControl1.TabPages.RemoveAt(1)
                        End If
                    End If
                    If GlobalVariable1.GFName = "TopLastRecord" Then
                        If GlobalVariable1.gCFTopLastOptions = "Summary" Then

                        Else
                            TabControl1.TabPages.RemoveAt(1)
                        End If
                    End If

                    If GlobalVariable1.GFName = "Outliers" Then
                        If GlobalVariable1.gReIncrVal = "Times" Then

                        Else
                            TabControl1.TabPages.RemoveAt(1)
                        End If
                    End If
                    If GlobalVariable1.GFName = "ListToFind" Then
                        If GlobalVariable1.gReIncrVal = "WeekDay" Or GlobalVariable1.gReIncrVal = "Day" Then

                        Else
                            TabControl1.TabPages.RemoveAt(1)
                        End If
                    End If
                Else
                    TabControl1.TabPages.RemoveAt(1)
                End If
            Catch ex As Exception

            End Try


            ' DoubleBuffered is an extension method from the imported T_CAAT.ExtensionMethods.
            DataGridView1.DoubleBuffered(True)
            Try
                ' The grid binds to the table's DefaultView, so sorting and filtering in the grid
                ' act on that view.
                DataGridView1.DataSource = GlobalVariable1.cDs.Tables(0).DefaultView
            Catch ex1 As Exception
                Try
                    ' DataGridView rejects a total FillWeight above 65535. At the default weight
                    ' of 100, a table of 656 columns would reach 65600 and fail. Setting each
                    ' weight to 1 and binding again lets such wide results load.
                    For Each column In DataGridView1.Columns
                        column.fillweight = 1
                    Next
                    DataGridView1.DataSource = GlobalVariable1.cDs.Tables(0).DefaultView
                Catch ex10 As Exception
                    ' The first binding error is logged, not the retry's. The form then closes and
                    ' the handler stops, so nothing below runs without data.
                    Console.WriteLine(ex1.Message)
                    GlobalVariable1.EndProgressBar()
                    Try
                        Me.Close()
                    Catch ex11 As Exception

                    End Try
                    GC.Collect()
                    Exit Sub
                End Try

            End Try

            ' For MIS grouped by WeekOfYear, the grid's second and third columns are hidden.
            If GlobalVariable1.GFName = "MIS" And GlobalVariable1.gReIncrVal = "WeekOfYear" Then
                DataGridView1.Columns(1).Visible = False
                DataGridView1.Columns(2).Visible = False
            End If
        Catch ex1 As Exception
            ' Any failure in the block above, including a tab removal, ends the progress bar and
            ' closes the form.
            Console.WriteLine(ex1.Message)
            GlobalVariable1.EndProgressBar()
            Try
                Me.Close()
            Catch ex12 As Exception

            End Try

            GC.Collect()
            Exit Sub
        End Try
        ResultDataGridViewSettings()
        ' TotalRec is set from the bound row count before UpDateMyStatus is called.
        TotalRec = DataGridView1.RowCount
        UpDateMyStatus()
        ' These first resizes use DisplayedCells, so only the rows currently on screen are
        ' measured. The full AllCells sizing happens after the empty check.
        DataGridView1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        DataGridView1.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
        ' With no rows, the user is told and the form closes. When the trend-line flag is set,
        ' Excel's DisplayAlerts and ScreenUpdating are switched back on before leaving.
        If DataGridView1.RowCount = 0 Then
            MessageBox.Show("No Records", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
            If GlobalVariable1.TrendLineStatus = True Then
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If
            Try
                Me.Close()
            Catch ex As Exception

            End Try
            GC.Collect()
            Exit Sub
        End If
        DataGridView1.AutoResizeColumnHeadersHeight()
        DataGridView1.AllowUserToResizeRows = True
        DataGridView1.AutoFilter = True
        Ribbon1.Visible = True

        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        DataGridView1.AutoResizeColumns()
        For Each column As DataGridViewColumn In DataGridView1.Columns
            ' Column names are matched case-insensitively. With the custom format, 1234.5678
            ' displays as 1234.568, so at most three decimals are shown.
            If LCase(column.Name) = "range" Then
                Try
                    DataGridView1.Columns(column.Index).DefaultCellStyle.Format = "#########.###"
                Catch ex As Exception

                End Try
            End If
        Next

        ' The sampling analyses always get the sampling commands. For every other analysis they
        ' are enabled only while Sampling_Status is True, and then according to the analysis and
        ' its options.
        If GlobalVariable1.GFName = "StraRandomNumeric" Or GlobalVariable1.GFName = "SRSDate" Or GlobalVariable1.GFName = "SRSCharacter" Then
            RP_Sampling.Enabled = True
            MenuSampling.Enabled = True
        Else
            If GlobalVariable1.Sampling_Status = True Then
                If GlobalVariable1.GFName = "QuickSummarise" Then
                    ' QuickSummarise allows sampling when gReSecFld contains "Count", or else when
                    ' the group-by query contains "Count". In VB, comparing a string to Nothing
                    ' with = is also true for an empty string, so an empty query disables
                    ' sampling.
                    If GlobalVariable1.gReSecFld.Contains("Count") Then
                        RP_Sampling.Enabled = True
                        MenuSampling.Enabled = True
                    Else
                        If GlobalVariable1.gReGroupByQry = Nothing Then
                            RP_Sampling.Enabled = False
                            MenuSampling.Enabled = False
                        Else
                            If GlobalVariable1.gReGroupByQry.Contains("Count") Then
                                RP_Sampling.Enabled = True
                                MenuSampling.Enabled = True
                            Else
                                RP_Sampling.Enabled = False
                                MenuSampling.Enabled = False
                            End If
                        End If
                    End If

                ElseIf GlobalVariable1.GFName = "MIS" Then
                    ' MIS looks for "Count" in its period type, but for "Cnt" in the group-by
                    ' query.
                    If GlobalVariable1.gRePeriodType.Contains("Count") Then
                        RP_Sampling.Enabled = True
                        MenuSampling.Enabled = True
                    Else
                        If GlobalVariable1.gReGroupByQry = Nothing Then
                            RP_Sampling.Enabled = False
                            MenuSampling.Enabled = False
                        Else
                            If GlobalVariable1.gReGroupByQry.Contains("Cnt") Then
                                RP_Sampling.Enabled = True
                                MenuSampling.Enabled = True
                            Else
                                RP_Sampling.Enabled = False
                                MenuSampling.Enabled = False
                            End If
                        End If
                    End If

                ElseIf GlobalVariable1.GFName = "TopLastRecord" Then
                    RP_Sampling.Enabled = True
                    MenuSampling.Enabled = True

                ElseIf GlobalVariable1.GFName = "TopLastRecords" Then
                    RP_Sampling.Enabled = True
                    MenuSampling.Enabled = True

                ElseIf GlobalVariable1.GFName = "Benfords Law" Or GlobalVariable1.GFName = "Benfords Law Two" Or
                    GlobalVariable1.GFName = "Benfords_FirstDigit" Or GlobalVariable1.GFName = "Benfords_SecondDigit" Or
                    GlobalVariable1.GFName = "Benfords_ThirdDigit" Or GlobalVariable1.GFName = "Benfords_FourthDigit" Or
                    GlobalVariable1.GFName = "Benfords_FirstTwoDigits" Or GlobalVariable1.GFName = "Benfords_FirstThreeDigits" Then
                    RP_Sampling.Enabled = True
                    MenuSampling.Enabled = True
                ElseIf GlobalVariable1.GFName = "Data Percentile Analysis Default" Then
                    RP_Sampling.Enabled = True
                    MenuSampling.Enabled = True
                ElseIf GlobalVariable1.GFName = "Cluster" Then
                    RP_Sampling.Enabled = True
                    MenuSampling.Enabled = True
                ElseIf GlobalVariable1.GFName = "Percentile Analysis Default" Then
                    RP_Sampling.Enabled = True
                    MenuSampling.Enabled = True
                ElseIf GlobalVariable1.GFName = "Cluster Analysis" Then
                    RP_Sampling.Enabled = True
                    MenuSampling.Enabled = True
                ElseIf GlobalVariable1.GFName = "DupIdentification" Then
                    ' DupIdentification enables sampling only for "Summary". Any other value
                    ' leaves both items in whatever state they already had.
                    If GlobalVariable1.gRePeriodType = "Summary" Then
                        RP_Sampling.Enabled = True
                        MenuSampling.Enabled = True
                    End If
                ElseIf GlobalVariable1.GFName = "CharacterAnalysis" Then
                    RP_Sampling.Enabled = True
                    MenuSampling.Enabled = True
                Else
                    ' Any analysis not named above gets sampling whenever Sampling_Status is True.
                    RP_Sampling.Enabled = True
                    MenuSampling.Enabled = True
                End If
            Else
                RP_Sampling.Enabled = False
                MenuSampling.Enabled = False
            End If
        End If

        Me.Text = GlobalVariable1.ResultFormName & " Results"

        If GlobalVariable1.gREeCAATDemo = True Then
            ' In demo mode, the title notes that only the first 5000 records are shown.
            Me.Text = Me.Text & " (Demo Version - Results are shown for First 5000 Records Only)"
        End If

        If GlobalVariable1.GFName = "CompareFiles" Then

        End If
        Try
            ' The extract menu starts enabled for the listed analyses, and the checks below switch
            ' it off for detail-style outputs. SoundEx needs "Default_Appr_Dup_Sum", TopLastRecord
            ' and TopLastRecords need "Summary", and Duplicates In Same Rows needs "Summary".
            ' SameSimilarity is turned off only for "Details", so any other period type keeps it.
            If GlobalVariable1.GFName = "SummarizeDuplicatesSingle" Or GlobalVariable1.GFName = "SummariseDuplicates" Or
              GlobalVariable1.GFName = "Total" Or GlobalVariable1.GFName = "Count" Or GlobalVariable1.GFName = "KeySummarise" Or GlobalVariable1.GFName = "QuickSummarise" Or
              GlobalVariable1.GFName = "MIS" Or GlobalVariable1.GFName = "Aging" Or GlobalVariable1.GFName = "Aging_TwoFld" Or
              GlobalVariable1.GFName = "SDate" Or GlobalVariable1.GFName = "SCharacter" Or GlobalVariable1.GFName = "SNumeric" Or
              GlobalVariable1.GFName = "SKeyfield" Or GlobalVariable1.GFName = "Classify" Or GlobalVariable1.GFName = "TopLastRecord" Or GlobalVariable1.GFName = "TopLastRecords" Or
              GlobalVariable1.GFName = "MVF" Or GlobalVariable1.GFName = "RSF" Or GlobalVariable1.GFName = "Duplicates In Same Rows" Or
             GlobalVariable1.GFName = "SameSimilarity" Or GlobalVariable1.GFName = "SoundEx" Or GlobalVariable1.GFName = "ListToFind" Or
             GlobalVariable1.GFName = "Compute_Compare" Then
                Mnu_Extract.Enabled = True

                If GlobalVariable1.GFName = "SoundEx" Then
                    If GlobalVariable1.gRePeriodType <> "Default_Appr_Dup_Sum" Then
                        Mnu_Extract.Enabled = False
                    End If
                End If

                If GlobalVariable1.GFName = "TopLastRecords" Then
                    If GlobalVariable1.gCFTopLastOptions <> "Summary" Then
                        Mnu_Extract.Enabled = False
                    End If
                End If
                If GlobalVariable1.GFName = "TopLastRecord" Then
                    If GlobalVariable1.gCFTopLastOptions <> "Summary" Then
                        Mnu_Extract.Enabled = False
                    End If
                End If

                If GlobalVariable1.GFName = "Duplicates In Same Rows" Then
                    If GlobalVariable1.gRePeriodType <> "Summary" Then
                        Mnu_Extract.Enabled = False
                    End If
                End If
                If GlobalVariable1.GFName = "SameSimilarity" Then
                    If GlobalVariable1.gRePeriodType = "Details" Then
                        Mnu_Extract.Enabled = False
                    End If
                End If


            Else
                Mnu_Extract.Enabled = False
            End If
        Catch ex As Exception

        End Try
        ' The progress bar is ended here, before the form is raised, and once more at the end of
        ' the handler.
        GlobalVariable1.EndProgressBar()
        Me.BringToFront()
        Me.Activate()
        ' The pattern gives a two-digit day, an abbreviated month name and a four-digit year,
        ' separated by literal spaces.
        DateSettings("dd' 'MMM' 'yyyy")
        If GlobalVariable1.GFName = "XML-Parser" Then
            ' These lines are outside any Try, so an XML-Parser result with fewer than six columns
            ' throws out of the handler.
            DataGridView1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridView1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Try

            Catch ex As Exception

            End Try
        End If
        If GlobalVariable1.GFName = "Compute_Compare" Then
            ' Fld_Displays holds column positions that VB converts from their string form to
            ' Integer. An entry of 3 hides the fourth column, and an out-of-range entry throws
            ' here.
            For i As Integer = 0 To GlobalVariable1.Fld_Displays.Count - 1
                Dim ColIndex As Integer = 0
                ColIndex = GlobalVariable1.Fld_Displays(i).ToString
                DataGridView1.Columns(ColIndex).Visible = False
            Next
        ElseIf GlobalVariable1.GFName = "Classify" Then
            For i As Integer = 0 To GlobalVariable1.Fld_Displays.Count - 1
                Dim ColIndex As Integer = 0
                ColIndex = GlobalVariable1.Fld_Displays(i).ToString
                DataGridView1.Columns(ColIndex).Visible = False
            Next
        End If
        Try
            If GlobalVariable1.GFName = "Classify" Then
                ' OnlyCount and OnlyPercentage are compared as strings, so only the exact text
                ' "False" hides the CountOf columns, or the "%_" and "PercentageOf" columns.
                If GlobalVariable1.OnlyCount = "False" Then
                    For i As Integer = DataGridView1.Columns.Count - 1 To 0 Step -1
                        Dim ColHeader As String = Nothing
                        ColHeader = DataGridView1.Columns(i).Name
                        If ColHeader.Contains("CountOf") Then
                            DataGridView1.Columns(i).Visible = False
                        End If
                    Next
                End If
            End If
            If GlobalVariable1.GFName = "Classify" Then
                If GlobalVariable1.OnlyPercentage = "False" Then
                    For i As Integer = DataGridView1.Columns.Count - 1 To 0 Step -1
                        Dim ColHeader As String = Nothing
                        ColHeader = DataGridView1.Columns(i).Name
                        If ColHeader.Contains("%_") Or ColHeader.Contains("PercentageOf") Then
                            DataGridView1.Columns(i).Visible = False
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

        ' The progress bar is ended again as the last step of a successful load.
        GlobalVariable1.EndProgressBar()

    End Sub

End Class
