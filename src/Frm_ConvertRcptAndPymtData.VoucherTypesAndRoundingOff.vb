' Checks a worksheet's voucher-number column for duplicates and loads voucher type names from a
' Tally ODBC source into the receipt and payment combo boxes. It can instead offer sheet columns
' as the choices, and it rounds the selected amount columns. The duplicate check hands a grouping
' query to FrmResultsEarlyBinding through the globals gREQryStr and s, then reads the grouped rows
' back from cDs. RoundingOff copies the active sheet and saves the workbook first. Then, on that
' copy, it rewrites each chosen amount column through a temporary ROUND helper column that it
' removes afterwards.
Imports Microsoft.Office.Interop
Imports System.Math
Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compares the number of distinct voucher numbers with the number of data rows. With 100 used
    ''' rows there are 99 data rows: 99 groups gives "No", and 95 groups gives "Yes". An empty
    ''' result also gives "Yes". If FrmResultsEarlyBinding returns False, TransIdHavingDuplicates
    ''' keeps its previous value. Errors are swallowed, and DisplayAlerts and ScreenUpdating stay
    ''' off when this method ends.
    ''' </summary>
    Private Sub Code2IdentifyDuplicates()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim ActiveSheetName As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            GFName = "DayBook_Extract"
            'SQL Query
            Dim REQryStr As String = "Select First([" & ActiveSheetName & "$].[" & cb_VchNumber.SelectedItem.ToString & "]) as [" & cb_VchNumber.SelectedItem.ToString & "] From [" & ActiveSheetName & "$] Group By [" & ActiveSheetName & "$].[" & cb_VchNumber.SelectedItem.ToString & "]"
            ' FrmResultsEarlyBinding takes no arguments, so the query and workbook path must be
            ' placed in these globals before the call. The query addresses the sheet as a table in
            ' the [SheetName$] form.
            gREQryStr = REQryStr
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FRN As New FrmNavigate
            With FRN
                If FrmResultsEarlyBinding() = True Then
                    'Yes, No
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        TransIdHavingDuplicates = "Yes"
                    Else
                        ' The subtraction drops the header row, which assumes the used range
                        ' begins at row 1.
                        Dim dataCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1
                        If cDs.Tables(0).Rows.Count = dataCount Then
                            TransIdHavingDuplicates = "No"
                        Else
                            TransIdHavingDuplicates = "Yes"
                        End If
                    End If
                End If
            End With
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Fills both combos with voucher type names read over ODBC, skipping repeats and empty values.
    ''' Each added name is also recorded in lst or lst1 for autocomplete. Any failure, including a
    ''' failed Open, is swallowed, which can leave the combos cleared or only partly filled.
    ''' </summary>
    Private Sub Load_VoucherTypes()
        Try
            Dim cn As New Odbc.OdbcConnection
            Dim dt As New DataTable
            Try
                'Checking for 32bit platform'
                If IntPtr.Size = 4 Then
                    cn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    'Checking for 64bit platform'
                ElseIf IntPtr.Size = 8 Then
                    cn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim dt_SQLSTR As String = ""
            dt_SQLSTR = "Select $Name as [Name] From VoucherType"
            cn.Open()
            Try
                'Initialization of DataAdapter'
                Dim DA As New Odbc.OdbcDataAdapter(dt_SQLSTR, cn)
                DA.Fill(dt)
            Finally
                ' Finally closes the connection even when Fill throws, and the outer Catch then
                ' absorbs the error.
                cn.Close()
            End Try
            ' Only the combo items are cleared here. lst, lst1 and the autocomplete sources keep
            ' earlier entries, so repeated calls append to them.
            Cbo_VchType4Rct.Items.Clear()
            Cbo_VchType4Pymt.Items.Clear()
            For Each r As DataRow In dt.Rows
                If Cbo_VchType4Rct.Items.Contains(r.Item(0)) = True Then
                ElseIf r(0) = Nothing Then
                Else
                    Cbo_VchType4Rct.Items.Add(r.Item(0))
                    lst.Add(r(0))
                End If
                If Cbo_VchType4Pymt.Items.Contains(r.Item(0)) = True Then
                ElseIf r(0) = Nothing Then
                Else
                    Cbo_VchType4Pymt.Items.Add(r.Item(0))
                    lst1.Add(r(0))
                End If
            Next
            Try
                ' Autocomplete suggests only the names gathered in this pass and earlier ones,
                ' with matches appended as the user types.
                MySource.AddRange(lst.ToArray())
                Cbo_VchType4Rct.AutoCompleteCustomSource = MySource
                Cbo_VchType4Rct.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_VchType4Rct.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try
            Try
                MySource1.AddRange(lst1.ToArray())
                Cbo_VchType4Pymt.AutoCompleteCustomSource = MySource1
                Cbo_VchType4Pymt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_VchType4Pymt.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Choosing fixed voucher types prefills each enabled combo with the default text "Receipt" or
    ''' "Payment".
    ''' </summary>
    Private Sub Rb_VchType_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_VchType.CheckedChanged
        If Rb_VchType.Checked = True Then
            If chk_Receipts.Checked = True Then
                Cbo_VchType4Rct.Text = "Receipt"
            End If
            If chk_Payments.Checked = True Then
                Cbo_VchType4Pymt.Text = "Payment"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Choosing a column replaces each enabled combo's items with a placeholder followed by the
    ''' column names from gCFOrderFields, with '#' turned back into '.'. Setting index 0 shows the
    ''' placeholder. lst_Rct and lst_Pymt grow on every toggle.
    ''' </summary>
    Private Sub Rb_VchTypeColumn_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_VchTypeColumn.CheckedChanged
        If Rb_VchTypeColumn.Checked = True Then
            If chk_Receipts.Checked = True Then
                Cbo_VchType4Rct.Items.Clear()
                Cbo_VchType4Rct.Items.Add("----Select the column----")
                For S As Integer = 0 To gCFOrderFields.Count - 1
                    Cbo_VchType4Rct.Items.Add(gCFOrderFields(S).ToString.Replace("#", "."))
                    lst_Rct.Add(gCFOrderFields(S).ToString.Replace("#", "."))
                Next
                Try
                    MySource_Rct.AddRange(lst_Rct.ToArray())
                    Cbo_VchType4Rct.AutoCompleteCustomSource = MySource_Rct
                    Cbo_VchType4Rct.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_VchType4Rct.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                Cbo_VchType4Rct.SelectedIndex = 0
            End If
            If chk_Payments.Checked = True Then
                Cbo_VchType4Pymt.Items.Clear()
                Cbo_VchType4Pymt.Items.Add("----Select the column----")
                For S As Integer = 0 To gCFOrderFields.Count - 1
                    Cbo_VchType4Pymt.Items.Add(gCFOrderFields(S).ToString.Replace("#", "."))
                    lst_Pymt.Add(gCFOrderFields(S).ToString.Replace("#", "."))
                Next
                Try
                    MySource_Pymt.AddRange(lst_Pymt.ToArray())
                    Cbo_VchType4Pymt.AutoCompleteCustomSource = MySource_Pymt
                    Cbo_VchType4Pymt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_VchType4Pymt.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                Cbo_VchType4Pymt.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unchecking clears the precision text so a stale value is not used later.
    ''' </summary>
    Private Sub Chk_RoundOff_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_RoundOff.CheckedChanged
        If Chk_RoundOff.Checked = True Then
            Txt_RoundOff.Enabled = True
        ElseIf Chk_RoundOff.Checked = False Then
            Txt_RoundOff.Enabled = False
            Txt_RoundOff.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Each rounding target is rewritten in four steps: insert a helper column, fill it with ROUND
    ''' formulas, paste the results over the original values, and delete the helper. After Copy the
    ''' new sheet becomes active, so every ActiveSheet step below works on the copy and the original
    ''' sheet keeps its values.
    ''' </summary>
    Private Sub RoundingOff()
        Dim copied As Boolean = False
        Dim prevAlerts As Boolean = Globals.ThisAddIn.Application.DisplayAlerts
        Try
            Dim Ac_SheetName As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Globals.ThisAddIn.Application.Sheets(Ac_SheetName).Select()
            Globals.ThisAddIn.Application.Sheets(Ac_SheetName).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            copied = True
            Try
                ' If the rename fails, for example because that name already exists, Excel's
                ' default copy name is kept.
                Globals.ThisAddIn.Application.ActiveSheet.Name = Ac_SheetName & "_Copy"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
            ' An error before the copy exists aborts with a message. An error after the copy is
            ' ignored, and rounding continues.
            If Not copied Then
                MsgBox(ex.Message)
                Exit Sub
            End If
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = prevAlerts
        End Try
        'This adding arraylist not in check box change event.. problem arising because frequent change of checkbox change event
        If rb_SingleCredit.Checked = True Then
            Dim Amt1Col As String = cb_Amt1.SelectedItem.ToString
            If Ary_RoundingOff_NumCol.Contains(Amt1Col) = True Then
            Else
                Ary_RoundingOff_NumCol.Add(cb_Amt1.SelectedItem.ToString)
            End If
        End If
        If rb_MultipleCredit.Checked = True Then
            Dim Amt1Col As String = cb_Amt1.SelectedItem.ToString
            If Ary_RoundingOff_NumCol.Contains(Amt1Col) = True Then
            Else
                Ary_RoundingOff_NumCol.Add(cb_Amt1.SelectedItem.ToString)
            End If
            Dim Amt2Col As String = cb_Amt2.SelectedItem.ToString
            If Ary_RoundingOff_NumCol.Contains(Amt2Col) = True Then
            Else
                Ary_RoundingOff_NumCol.Add(cb_Amt2.SelectedItem.ToString)
            End If
        End If
        Try
            Dim RoundingOffCntrVle As String = Trim(Txt_RoundOff.Text)
            ' The used row count serves as the last data row, again assuming the data starts at
            ' row 1.
            Dim datacount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            For r As Integer = 0 To Ary_RoundingOff_NumCol.Count - 1
                Dim Str_NumCol As String = Ary_RoundingOff_NumCol(r).ToString
                ' A selected column is rounded only if its name also appears in gCFNum.
                For c As Integer = 0 To gCFNum.Count - 1
                    Dim Str_NumColGConstant As String = gCFNum(c).ToString
                    If Str_NumColGConstant = Str_NumCol Then
                        'Entire Column Selection based on Field Name Text Find
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        ' Finds the header in row 1 as a whole-cell, case-insensitive match. The
                        ' REMOVEALPHA result is then used as a column letter.
                        Globals.ThisAddIn.Application.Selection.Find(What:=Str_NumColGConstant, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                        Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, _
                        MatchCase:=False, SearchFormat:=False).Select
                        Dim ActiveCellAddress As String = Globals.ThisAddIn.Application.Selection.Address
                        ActiveCellAddress = REMOVEALPHA(ActiveCellAddress)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ActiveCellAddress & ":" & ActiveCellAddress).Select()
                        ' Inserting at the header's column shifts the amounts one column right.
                        ' For amounts in D, the blank helper column becomes D and the amounts move
                        ' to E.
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                        'Adding RoundOff Field
                        Globals.ThisAddIn.Application.ActiveSheet.Range(ActiveCellAddress & "1").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "RoundOff"

                        Globals.ThisAddIn.Application.ActiveSheet.Range(ActiveCellAddress & "2").Select
                        ' RC[1] points at the shifted amount cell in the same row, so in the
                        ' example D2 becomes =ROUND(E2,n), with the precision text inserted as
                        ' typed.
                        Dim FormulaStr As String = "=ROUND(RC[1]," & RoundingOffCntrVle & ")"
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = FormulaStr
                        Globals.ThisAddIn.Application.ActiveSheet.Range(ActiveCellAddress & "2").Select()
                        ' AutoFill copies the formula from row 2 down to the last data row.
                        Globals.ThisAddIn.Application.Selection.AutoFill _
                           (Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(ActiveCellAddress & "2:" & ActiveCellAddress & datacount))
                        Globals.ThisAddIn.Application.ActiveSheet.Range(ActiveCellAddress & "2:" & ActiveCellAddress & datacount).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Dim Str_ValueCol As String = ""
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            ' Finds the header again at its shifted position, E in the example. If
                            ' it is missing, Str_ValueCol stays empty, and the next Range call
                            ' throws into the outer Catch, which also stops any remaining columns.
                            Globals.ThisAddIn.Application.Selection.Find(What:=Str_NumColGConstant, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                         Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                         SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, _
                         MatchCase:=False, SearchFormat:=False).Select
                            Str_ValueCol = Globals.ThisAddIn.Application.Selection.Address
                            Str_ValueCol = REMOVEALPHA(Str_ValueCol)
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Str_ValueCol & "2").Select()
                        ' Pasting values overwrites the original amounts with the rounded numbers,
                        ' so the helper column can be removed without breaking references.
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, _
                        Transpose:=False)
                        Globals.ThisAddIn.Application.CutCopyMode = False
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Str_ValueCol & "2:" & Str_ValueCol & datacount).Select()
                            ' Cells whose ROUND result was #VALUE!, for example from text amounts,
                            ' become 0.
                            Globals.ThisAddIn.Application.Selection.Replace(What:="#VALUE!", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, _
                            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Catch ex As Exception
                        End Try
                        ' Deleting the helper moves the amounts back to their original letter, so
                        ' the next column's header search sees the original layout.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ActiveCellAddress & ":" & ActiveCellAddress).Delete
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
