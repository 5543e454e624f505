Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports T_CAAT.GlobalVariable1
Imports System.Collections
Imports WINCER_PF

Imports T_CAAT.ExtensionMethods
Imports System.Data.Odbc
Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    'for excel count
    Private Sub Btn_QuickTip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_QuickTip.Click

        Using obj_frm_TCAAT_TipOftheDay As New Frm_TCAAT_TipOftheDay
            obj_frm_TCAAT_TipOftheDay.ShowDialog()
        End Using
    End Sub


    Private Sub Chk_Trendlines_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Trendlines_Vch.CheckedChanged
        If Chk_Trendlines_Vch.Checked = True Then

            Try

                ' Set the global variable for TCAAT_TrendlineStatus and DB_TrendlineStatus to True
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"

                ' Display the Trendline form
                Try
                    Dim frm_trendline As New Frm_Trendline()
                    frm_trendline.ShowDialog()
                Catch ex As Exception

                End Try

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A primary column (DB_Trendline5) and a transpose column (DB_Trendline7) are both required.
    ''' Group-by conditions in DB_Trendline9 route the work through PerformGroupBy; otherwise the
    ''' two columns are read directly through OLE DB.
    ''' </summary>
    Public Sub DB_TrendLines()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        'Check if the Primary and Transpose columns are selected
        If DB_Trendline5 = "" Then
            MessageBox.Show("Please select Primary Column.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            'JW-76 Condition to check the values are empty or not in the transpose column.
        ElseIf DB_Trendline7 = "" Then
            MessageBox.Show("Please select Column to Transpose.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            '=====================JON - 198 Start here===============================
            Try  'validation check JON-81
                If DB_Trendline1 = "CombineDebitAndCredit" Then
                    Combine_Columns()
                    ' The same column for debit and credit was refused there, so no trendline
                    ' is built either.
                    If DB_Trendline2 = DB_Trendline3 Then Exit Sub
                End If
            Catch ex As Exception
            End Try
            '=====================JON - 198 END===============================
            'JON-232 Start here ---if selected only 2 records qry showing excel sheet error & also when we value like mutiple records then also working Change for excel Blank Row is not Acceptable
            If msoffice = "Excel.Application.14" Then    'this is Only for Excel Not WPS Libre 

                Try 'JON-232 EMPTY CELLS not allow to have in transpose column

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

                    ' Find matches the whole header text in row 1, ignoring case. If the header is
                    ' absent, Find returns Nothing, the Select throws, and the column is left
                    ' unchanged.
                    Globals.ThisAddIn.Application.Selection.Find(What:=DB_Trendline7, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                  LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext,
                  MatchCase:=False, SearchFormat:=False).Select()

                    Dim address As String = Nothing
                    address = Globals.ThisAddIn.Application.Selection.Address
                    address = REMOVEALPHA(address)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(address & ":" & address & "").Select()

                    ' Replacing whole-cell empty values with 0 keeps blank cells out of the
                    ' transpose column before it is queried.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole,
                                                  SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' This moves the selection off the whole column onto the first data cell.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Catch ex As Exception
                End Try
            End If
            'JON-232 End here 

            If DB_Trendline15 = "Chart" Then
                ' "Worksheet" takes the new-sheet and below-data flags from the user's choices.
                ' "DisplayForm" clears both. Any other value leaves the three globals as they
                ' were.
                If DB_Trendline20 = "Worksheet" Then
                    TrendChartDisplayForm = False
                    If DB_Trendline17 = "NewSheet" Then
                        TrendChartNewsheet = True
                    Else
                        TrendChartNewsheet = False
                    End If
                    If DB_Trendline18 = "BelowOfData" Then
                        TrendChartPositionBelow = True
                    Else
                        TrendChartPositionBelow = False
                    End If
                ElseIf DB_Trendline20 = "DisplayForm" Then
                    TrendChartDisplayForm = True
                    TrendChartNewsheet = False
                    TrendChartPositionBelow = False
                End If
            End If
            Try
                StartPrB()
                ' A non-empty DB_Trendline9 means group-by conditions were given.
                If DB_Trendline9.Count <> 0 Then
                    'If Condition specified then
                    PerformGroupBy()
                    EndPrb()
                Else
                    'if condition not specified
                    processThread.Show("Adding Trendline...Please wait.")

                    Try
                        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        tabname = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ' HDR=YES makes row 1 the column names, so DB_Trendline5 and DB_Trendline7
                        ' must match the header text exactly.
                        Dim oleRead = CStr(("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=")) & s & ";Extended Properties=""Excel 12.0;HDR=YES;"""
                        Dim cn01 As New OleDbConnection
                        Dim dt01 As New DataTable
                        cn01 = New OleDbConnection(oleRead)
                        cn01.Open()

                        ' The "$" suffix addresses the whole worksheet. Column names go in without
                        ' brackets, so they must be plain names with no spaces or reserved words.
                        Dim str01 As String = CStr(("Select ")) & DB_Trendline5 & "," & DB_Trendline7 & " from [" & tabname & "$]"
                        Dim da01 As OleDbDataAdapter = New OleDbDataAdapter(str01, cn01)
                        Try
                            da01.Fill(dt01)
                        Finally
                            cn01.Close()
                        End Try
                        Try
                            'JON - 111
                            If DB_Trendline20 = "DisplayForm" Then
                                ' The queried table is passed only to the display-form path.
                                addTrendlineNewlogic(dt01)
                            Else
                                AddTrendLine()
                            End If
                        Catch ex As Exception
                        End Try
                        If DB_Trendline15 = "Chart" Then
                            AdditionalOptions()
                        Else
                            AdditionalOptions()
                        End If
                    Catch ex As Exception

                    End Try
                    EndPrb()
                End If
                EndPrb()
            Catch ex As Exception

            End Try
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub
    Private Sub Combine_Columns()
        ' Return only leaves this method; DB_TrendLines then stops before the trendline steps.
        If DB_Trendline2 = DB_Trendline3 Then
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            MessageBox.Show("Both the Selected Debit and Credit column is Same", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        Else 'eCAAT JON-107 start.
            '================================================================
            '--- for to check which selected comboBox (Debit or Credit) is the first 
            'column in worksheet and based on that if first it will add a new column
            'of total at the last.
            '=================================================================
            If DB_Trendline4 = "Debit" Then 'This check condinitally for Debit column is left beside or after the credit column 
                'in the worksheet, based on that it add new column of total at the last.
                MinusCol = (column - 1)
            ElseIf DB_Trendline4 = "Credit" Then 'This check condinitally for Credit column is left beside or after the debit column 
                'in the worksheet, based on that it add new column of total at the last.
                MinusCol = column
            End If

            If MinusCol = column Then
                OtherCol = (column - 1)
            Else
                OtherCol = column
            End If

            row = (Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count)
            column = (Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count)

            Try 'for write formuale to the last column of total.
                'JON -153 Changing the field Name
                FldName = CheckListOfFieldName("DR_CR")
                ' The header goes one column past the used range. With 5 used columns, FldName
                ' lands in column 6, and totalCol below then reads 6 because the header widens the
                ' used range.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (column + 1)).value = FldName
                totalCol = (Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count)

                debitCol = DB_Trendline2
                creditCol = DB_Trendline3

                ' Header matching ignores case and stops at the first match, so a duplicated
                ' header name uses its leftmost column.
                For col As Integer = 1 To column
                    If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, col).value)) = LCase(debitCol) Then
                        d_n = col
                        Exit For
                    End If
                Next

                For col As Integer = 1 To column
                    If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, col).value)) = LCase(creditCol) Then
                        c_n = col
                        Exit For
                    End If
                Next

                ' Row 1 holds the headers. The used-range row count is taken as the last data row,
                ' which assumes the data starts in row 1.
                For i = 2 To row

                    ' Cell values are converted to Double, so fractions are kept and empty cells
                    ' become 0. A non-numeric cell throws here, outside the
                    ' per-row Try, and the outer catch then ends the whole loop.
                    Dim debitR As Double = Globals.ThisAddIn.Application.Cells(i, d_n).value
                    Dim creditR As Double = Globals.ThisAddIn.Application.Cells(i, c_n).value

                    Try

                        ' Debit-first rules: when both amounts are nonzero the net is credit minus
                        ' debit (500 and 200 give -300). A zero debit copies the credit unchanged.
                        ' Otherwise the debit is written negated.
                        If DB_Trendline4 = "Debit" Then
                            If debitR <> 0 And creditR <> 0 Then
                                Dim total As Double = creditR - debitR

                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = total

                            ElseIf debitR = 0 Then
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = creditR
                            Else
                                If debitR < 0 Then
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = debitR
                                Else
                                    ' A positive debit is written as sign-prefixed text, so 150
                                    ' becomes "-150".
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = "-" & debitR
                                End If
                            End If
                        ElseIf DB_Trendline4 = "Credit" Then
                            If creditR <> 0 And debitR <> 0 Then
                                Dim total As Double = debitR - creditR
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = total
                            ElseIf creditR = 0 Then
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = debitR
                            Else
                                If creditR < 0 Then
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = creditR
                                Else
                                    ' Same rule as the debit side: a positive credit of 150 is
                                    ' written as "-150".
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = "-" & creditR
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                Next

                ' The OLE DB query in DB_TrendLines reads the saved file from disk, so the new net
                ' column must be saved first or the query will not see it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Close()

            Catch ex As Exception
            End Try
            Close()

        End If
    End Sub
    'eCAAT JON-107 end.

    Protected Sub PerformGroupBy()
        Try

            ' The query globals are cleared so that nothing from an earlier run leaks into this
            ' one.
            EmptyGlobalVariables()
            gReActualcond = Nothing
            gReGroupBy = Nothing
            gReGroupByQry = Nothing
            gReFirstFld = "[" & DB_Trendline5 & "]"
            gReSecFld = "[" & DB_Trendline7 & "]"
            ' The primary field cannot also be a group-by field. DialogResult None keeps the form
            ' open so the choice can be corrected.
            For i = 0 To DB_Trendline9.Count - 1
                If DB_Trendline5 = DB_Trendline9.Item(i) Then
                    MessageBox.Show("Cannot Group By Field " & gReFirstFld & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                    ' Setting DialogResult to None keeps the form open after the message.
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Return
                End If
            Next


            Try
                gRESelFld_ToDis = New ArrayList()
                For i0 = 0 To DB_Trendline19.Count - 1
                    gRESelFld_ToDis.Add(DB_Trendline19(i0).ToString())
                Next
            Catch ex As Exception

            End Try
            If gReGroupBy <> Nothing Then
                gREQryStr = "Select " & gReFirstFld & "," & gReGroupByQry & " from [" & tabname & "] " & gReActualcond & " group by " & gReGroupBy & "" & gReFirstFld & " "
            End If
            'JW-57 check if eCTemp is Yes
            GFName = "TrendLine"
            ' In template mode the run is only logged, not executed.
            If eCTemp = "Yes" Then
                'JW-57 if eCTemp is yes then 
                temp_GFunName = "TrendLine"
                AddTo_TemplateLog(1)
            Else
                Dim obj_FrmNavigate As New FrmNavigate
                With obj_FrmNavigate

                    Dim bool_FrmResultsEarlyBinding = FrmResultsEarlyBinding()
                    If bool_FrmResultsEarlyBinding = True Then
                        ' A True result is followed by a read of cDs.Tables(0); zero rows ends the
                        ' run with a message.
                        If cDs.Tables(0).Rows.Count = 0 Then
                            EndPrb()
                            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End If
                    Else
                        MessageBox.Show(WINCER_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        EndPrb()
                        Exit Sub
                    End If
                    ' DataTable.Copy returns a table that belongs to no DataSet, which lets it be
                    ' added to the new cDs at 370 without an ownership error.
                    Dim cDT = cDs.Tables(0).Copy

                    cDs = New DataSet()
                    Dim cntfld As String = Nothing
                    Try
                        ' The count column name comes from the first group-by field with brackets
                        ' removed: "[Account],[Date]" gives "cnt_Account". If gReGroupBy is
                        ' Nothing, Split throws and cntfld stays Nothing.
                        Dim gR_ORARR() As String = gReGroupBy.Split(",")
                        cntfld = "cnt_" & gR_ORARR(0).Replace("[", "").Replace("]", "")
                    Catch ex As Exception

                    End Try

                    processThread.Show("Extracting data...Please wait.")


                    ' DB_Trendline11 must be numeric text. CInt throws otherwise, and only the
                    ' outer catch handles it, with no message shown.
                    Dim frequncy As Integer = CInt(DB_Trendline11)

                    Dim dt2 As DataTable
                    Try
                        If DB_Trendline10 = "Occurence" Then

                            ' The count filter is strictly greater, so a frequency of 3 keeps
                            ' counts of 4 and up. If no row matches, CopyToDataTable throws, and
                            ' the catch below shows the condition message.
                            dt2 = cDT.Select("[" & cntfld & "]  > " & frequncy & "").CopyToDataTable

                        Else
                            dt2 = cDT
                        End If
                    Catch ex As Exception
                        MessageBox.Show("Please select a valid condition for trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True

                        Exit Sub
                    End Try



                    ' The table is either the filtered copy or the unfiltered cDT, and neither
                    ' belongs to another DataSet.
                    cDs.Tables.Add(dt2)
                    AddToAuditLog(cDs.Tables(0).Rows.Count)

                    ExtensionMethods.ExtensionMethods.DoubleBuffered(.DataGridView1, True)
                    .DataGridView1.DataSource = cDs.Tables(0)

                    Dim cDT1 = Extract_Result_from_CDs(.DataGridView1)
                    cDs = New DataSet()
                    cDs = cDT1.Copy

                    .DataGridView1.DataSource = Nothing 'JON-113 Revise issue on freeze the pannels

                    .ExportToExcel()
                    EndPrb()
                    Try
                        If TL_ExtractValue = "Empty" Then
                            MessageBox.Show("No records available to generate trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Exit Sub

                        End If
                    Catch ex As Exception

                    End Try

                    processThread.Show("Adding trendline...Please wait.")
                    'JON-103 start 
                    Try
                        'JON - 111
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(cDs.Tables(0))
                        Else
                            AddTrendLine()
                        End If
                    Catch ex As Exception

                    End Try
                    'JON-103 end

                    AdditionalOptions()
                    EndPrb()

                End With

            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
