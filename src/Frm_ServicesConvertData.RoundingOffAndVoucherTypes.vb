' Handles part of a form that converts spreadsheet data: it shows or hides the additional-ledger
' checkboxes as party columns are picked, sets the form caption by voucher kind, fills the
' voucher-type box from an ODBC source, and rounds chosen amount columns on the active Excel
' sheet. RoundingOff first copies the active sheet and saves the workbook, then gathers column
' names into Ary_RoundingOff_NumCol and rounds only those also listed in GlobalVariable1.gCFNum.
' Rounding goes through a temporary helper column whose values are pasted back over the original,
' so the sheet keeps its column layout. Errors in the rounding loop are passed on to the caller.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Management
Imports Microsoft.Win32
Imports System.ComponentModel.DataAnnotations
Imports System.Math
Imports System.Web.Script.Serialization
Imports WINCER_Tab.CustomTabControl
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Microsoft.Win32.TaskScheduler


Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The placeholder entry counts as no selection, so the additional-ledgers option shows only
    ''' once a real column is picked; any error here is ignored.
    ''' </summary>
    Private Sub cb_CrPartyName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CrPartyName.SelectedIndexChanged
        Try
            If cb_CrPartyName.SelectedItem Is Nothing OrElse cb_CrPartyName.SelectedItem.ToString = "----Select the column----" Then
                Chk_AdditionalLedgers_Cr.Visible = False
            Else
                Chk_AdditionalLedgers_Cr.Visible = True
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Typed text is handled too: empty text hides the debit additional-ledgers option and any
    ''' other text shows it, without checking that the text names a real column.
    ''' </summary>
    Private Sub cb_DrPartyName_TextChanged(sender As Object, e As EventArgs) Handles cb_DrPartyName.TextChanged
        If cb_DrPartyName.Text = "" Then
            Chk_AdditionalLedgers_Dr.Visible = False
        Else
            Chk_AdditionalLedgers_Dr.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Same rule as the debit box; this runs alongside the selection handler above, so whichever
    ''' handler fires last decides visibility.
    ''' </summary>
    Private Sub cb_CrPartyName_TextChanged(sender As Object, e As EventArgs) Handles cb_CrPartyName.TextChanged
        If cb_CrPartyName.Text = "" Then
            Chk_AdditionalLedgers_Cr.Visible = False
        Else
            Chk_AdditionalLedgers_Cr.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Reads voucher type names over ODBC into a table, then fills Cbo_Conect2TallyVchType and its
    ''' autocomplete list with each distinct, non-null name in query order. Any failure, including
    ''' an unreachable data source, is swallowed and leaves the box as far as it got.
    ''' </summary>
    Private Sub Load_VoucherTypes()
        Try

            Dim conn As New System.Data.Odbc.OdbcConnection
            Dim dt As New DataTable
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one; each bitness gets its
            ' own DSN because an ODBC driver must match the bitness of the process.
            If IntPtr.Size = 4 Then
                Try
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;" & "PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                Catch ex As Exception
                End Try
            ElseIf IntPtr.Size = 8 Then
                Try

                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;" & "PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                Catch ex As Exception
                End Try
            End If

            Dim Str_Query As String = ""
            Str_Query = "Select $Name as [Name] From VoucherType"
            conn.Open()

            ' Finally closes the connection even when Fill fails; that error then reaches the
            ' outer Catch.
            Try
                Dim adapter As New OdbcDataAdapter(Str_Query, conn)
                adapter.Fill(dt)
            Finally
                conn.Close()
            End Try

            Cbo_Conect2TallyVchType.Items.Clear()
            For Each row As DataRow In dt.Rows
                ' Duplicates are skipped, so a name returned twice appears once in the box.
                If Cbo_Conect2TallyVchType.Items.Contains(row(0)) Then
                    Continue For
                End If

                ' Skip the row if the value in the first column (index 0) is null
                If IsDBNull(row(0)) OrElse row(0) = Nothing Then
                    Continue For
                End If
                Cbo_Conect2TallyVchType.Items.Add(row(0))
                ' lst gathers the same names for the autocomplete source built below.
                lst.Add(row(0))
            Next


            Try
                ' Nothing here clears lst or MySource before adding, so a repeat call adds the
                ' names to the autocomplete source again.
                Me.MySource.AddRange(lst.ToArray())
                Cbo_Conect2TallyVchType.AutoCompleteCustomSource = Me.MySource
                Cbo_Conect2TallyVchType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_Conect2TallyVchType.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try
            ' When no names were loaded, index 0 is out of range; the throw lands in the outer
            ' Catch and the box stays empty.
            Cbo_Conect2TallyVchType.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Unchecking also clears the digits box, so an old value is not reused when the option is
    ''' turned on again.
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
    ''' Rounds each chosen amount column of the active sheet to the number of decimals typed in
    ''' Txt_RoundOff, working on a copy of the sheet. The copy-and-save step runs first; the column
    ''' list is then built from whichever debit and credit radio buttons are checked.
    ''' </summary>
    Private Sub RoundingOff()
        Dim copied As Boolean = False
        Dim prevAlerts As Boolean = Globals.ThisAddIn.Application.DisplayAlerts
        Try
            Dim currentSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.Sheets(If(currentSheetName, "")).Select()
            ' Copy with After places the duplicate right after the active sheet and makes it
            ' active, so every later ActiveSheet call works on the copy and the original sheet is
            ' left as it was.
            Globals.ThisAddIn.Application.Sheets(If(currentSheetName, "")).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            ' Once the copy exists, later failures in this block are not reported and processing
            ' goes on with the copy.
            copied = True
            ' If a sheet with this name already exists, Excel refuses the rename, and the copy
            ' keeps its default name; the save below still runs.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = currentSheetName & "_Copy"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Alerts are off only for the save; the Finally below restores them.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
            ' A failure before the copy leaves nothing to round on, so the user sees the message
            ' and the method stops.
            If Not copied Then
                MsgBox(ex.Message)
                Exit Sub
            End If
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = prevAlerts
        End Try


        If rb_SingleDebit.Checked = True Then
            ' SelectedItem must be set whenever this radio button is checked; otherwise ToString
            ' throws here, outside the rounding Try, and the error goes to the caller.
            Dim ColNam1 As String = cb_DrAmt.SelectedItem.ToString()
            If Ary_RoundingOff_NumCol.Contains(ColNam1) Then

                '  Do nothing if entry already exists
            Else
                Ary_RoundingOff_NumCol.Add(cb_DrAmt.SelectedItem.ToString)
            End If
        End If
        If rb_MultipleDebit.Checked = True Then
            For I As Integer = 0 To chkl_AdditionalDetails.CheckedItems.Count - 1
                Dim ColNam1 As String = chkl_AdditionalDetails.CheckedItems(I).ToString()

                ' Check if ColNam1 already exists in the collection
                If Ary_RoundingOff_NumCol.Contains(ColNam1) Then

                    '  Do nothing if entry already exists
                Else
                    Ary_RoundingOff_NumCol.Add(chkl_AdditionalDetails.CheckedItems(I).ToString)
                End If
            Next
        End If
        If rb_SingleCredit.Checked = True Then
            Dim ColNam1 As String = cb_CrAmt.SelectedItem.ToString()
            If Ary_RoundingOff_NumCol.Contains(ColNam1) Then

                '  Do nothing if entry already exists
            Else
                Ary_RoundingOff_NumCol.Add(cb_CrAmt.SelectedItem.ToString)
            End If
        End If

        If rb_MultipleCredit.Checked = True Then
            For I As Integer = 0 To chkl_DrOrCr.CheckedItems.Count - 1

                Dim ColNam1 As String = chkl_DrOrCr.CheckedItems(I).ToString()

                ' Check if ColNam1 already exists in the collection
                If Ary_RoundingOff_NumCol.Contains(ColNam1) Then

                    '  Do nothing if entry already exists
                Else
                    Ary_RoundingOff_NumCol.Add(chkl_DrOrCr.CheckedItems(I).ToString)
                End If
            Next
        End If
        Try
            ' These extra names are appended without the duplicate check, and any error while
            ' reading them is ignored.
            For I As Integer = 0 To GlobalVariable1.Ary_RoundOff4ServiceJVs.Count - 1
                Dim columnValue As String = GlobalVariable1.Ary_RoundOff4ServiceJVs(I).ToString()
                Ary_RoundingOff_NumCol.Add(columnValue)
            Next
        Catch ex As Exception

        End Try


        Dim HelperCol As String = ""
        Try
            Dim str_RoundOf As String = Trim(Txt_RoundOff.Text)
            ' The row count of the used range serves as the last data row; it equals the true last
            ' row when the used range starts in row 1.
            Dim LastRowIndex As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Only names found both in the gathered list and in gCFNum are rounded; for each such
            ' name the header is located in row 1 and handled as below.
            For J As Integer = 0 To Ary_RoundingOff_NumCol.Count - 1
                Dim ColIns As String = Ary_RoundingOff_NumCol(J).ToString
                For K As Integer = 0 To GlobalVariable1.gCFNum.Count - 1
                    Dim CmpCol As String = GlobalVariable1.gCFNum(K).ToString
                    If CmpCol = ColIns Then

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        With Globals.ThisAddIn.Application.Selection
                            ' The search covers row 1 only, matching the whole header without
                            ' regard to case. If no header matches, Find returns Nothing, Select
                            ' throws, and the outer Catch hands the error to the caller.
                            .Find(What:=CmpCol, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                            Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:= _
                            Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        End With
                        Dim CurrentAddress As String
                        CurrentAddress = Globals.ThisAddIn.Application.Selection.Address
                        ' The address of the found header is passed through REMOVEALPHA, and the
                        ' result is then used as a column reference.
                        CurrentAddress = GlobalVariable1.REMOVEALPHA(CurrentAddress)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(CurrentAddress & ":" & CurrentAddress & "").Select()
                        With Globals.ThisAddIn.Application.Selection
                            ' Inserting at the header's column pushes the original data one column
                            ' right, so the new empty column sits directly to its left, which is
                            ' what RC[1] below refers to.
                            .Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        End With
                        HelperCol = CurrentAddress
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "General"

                        Globals.ThisAddIn.Application.ActiveSheet.Range(CurrentAddress & "1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "RoundOff"
                        Globals.ThisAddIn.Application.ActiveSheet.Range(CurrentAddress & "2").Select()
                        ' Example: header Amount in column C and 2 typed as decimals; after the
                        ' insert Amount is in D, C2 gets =ROUND(D2,2), and 12.346 becomes 12.35.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=ROUND(RC[1]," & str_RoundOf & ")"
                        Globals.ThisAddIn.Application.ActiveSheet.Range(CurrentAddress & "2").Select()
                        ' AutoFill copies the relative formula down to LastRowIndex, so each row
                        ' rounds its own neighbour to the right.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(CurrentAddress & "2:" & CurrentAddress & "" & LastRowIndex))
                        Globals.ThisAddIn.Application.ActiveSheet.Range(CurrentAddress & "2:" & CurrentAddress & "" & LastRowIndex & "").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Dim Columns As String = ""
                        Try
                            ' The header is searched again because the insert moved it one column
                            ' right; in the example this finds D1.
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            With Globals.ThisAddIn.Application.Selection
                                .Find(What:=CmpCol, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                                Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:= _
                                Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            End With
                            Columns = Globals.ThisAddIn.Application.Selection.Address
                            Columns = GlobalVariable1.REMOVEALPHA(Columns)

                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Columns & "2").Select()
                        ' Pasting values puts the rounded numbers over the originals, so no
                        ' formula is left pointing at the helper column that is deleted next.
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:= _
                        Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.CutCopyMode = False

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Columns & "2:" & Columns & "" & LastRowIndex).Select()
                            With Globals.ThisAddIn.Application.Selection
                                ' Whole-cell #VALUE! entries, which ROUND yields for non-numeric
                                ' amounts, are replaced with 0; a failure here is ignored.
                                .Replace(What:="#VALUE!", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                                :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            End With
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Catch ex As Exception

                        End Try

                        ' Deleting the helper column shifts the rounded data back to its original
                        ' column, C in the example, and clearing HelperCol tells the Catch below
                        ' that nothing is left to remove.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(CurrentAddress & ":" & CurrentAddress & "").Delete()
                        HelperCol = ""

                    End If
                    ' Resetting the active cell to A1 gives the next Find the same starting point,
                    ' so the row 1 search begins after A1 and reaches A1 last.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Next

            Next
        Catch ex As Exception
            ' The helper column is taken out again and the caller tells the user and stops.
            If HelperCol <> "" Then Globals.ThisAddIn.Application.ActiveSheet.Columns(HelperCol & ":" & HelperCol).Delete()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The caption follows the chosen voucher kind; each handler acts only for the button being
    ''' checked, since CheckedChanged also fires on the button being cleared.
    ''' </summary>
    Private Sub Rb_ServiceJV_General_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_ServiceJV_General.CheckedChanged
        If Rb_ServiceJV_General.Checked = True Then
            Me.Text = "Services / JV(s)"
        End If
    End Sub

    Private Sub Rb_DebitNote_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DebitNote.CheckedChanged
        If Rb_DebitNote.Checked = True Then
            Me.Text = "Debit Note"
        End If
    End Sub
    Private Sub Rb_CreditNote_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_CreditNote.CheckedChanged
        If Rb_CreditNote.Checked = True Then
            Me.Text = "Credit Note"
        End If
    End Sub
End Class
