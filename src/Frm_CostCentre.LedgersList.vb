' Builds a new worksheet listing every ledger with its parent and primary group, and keeps the
' form's option controls consistent with one another. LedgersList opens an ADODB connection
' through an ODBC DSN and then a recordset. It adds a sheet, binds an Excel QueryTable to the
' recordset and refreshes it, closes the connection, then formats the sheet. Along the way it sets
' the shared fields LedgersListName, cDs and RCnt. The event handlers copy checkbox states into
' radio buttons and enable or disable option groups, so one change can start a chain of
' CheckedChanged handlers.
Imports Microsoft.Office.Interop
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are declared WithEvents so the Handles clauses below can bind to them.
    ''' </summary>
    Friend WithEvents Rb_Ext_CCVouchers As RadioButton
    Friend WithEvents Rb_Monthly_CCVouchers As RadioButton
    Friend WithEvents Rb_Monthly_CCTransactions As RadioButton
    Friend WithEvents Chk_CC_Transactions As CheckBox
    Friend WithEvents Chk_CCVouchers As CheckBox

    Private Sub LedgersList()
        Dim ObjRst As Object = Nothing
        Dim ObjCon As Object = Nothing
        Try
            Dim TableName As String = Nothing
            ' Each source column is aliased in brackets, so the result headers read Name, Parent
            ' and Primary Group rather than the raw $-prefixed field names.
            Dim Colm As String = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group]"

            TableName = "ListofAllLedgers"

            Dim xlqt As Excel.QueryTable

            Try
                ' The DSN must match the bitness of the Excel process: a 4-byte pointer means
                ' 32-bit Office and the 32-bit driver, an 8-byte pointer means 64-bit. Any failure
                ' to open is reported to the user and ends the run.
                If IntPtr.Size = 4 Then
                    ObjCon = CreateObject("ADODB.Connection")
                    ObjCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ObjCon = CreateObject("ADODB.Connection")
                    ObjCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                Throw
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try

            Dim cRow As Integer = 1
            Try
                ObjRst = CreateObject("ADODB.Recordset")
                ' A value of 3 is ADO's client-side cursor; the Open arguments 1 and 3 request a
                ' keyset cursor with optimistic locking.
                ObjRst.CursorLocation = 3
                ObjRst.Open("Select " & Colm & " From  " & TableName & " ", ObjCon, 1, 3)

                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                MsgBox(ex.Message)
                ' Rethrowing skips all sheet work and lands in the outer Catch, which ends the
                ' progress bar; the Finally still closes whatever was opened.
                Throw
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel refuses a sheet name that already exists. In that case the fallback
                ' appends the current millisecond, for example "All_ListofLedgers_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                ' LedgersListName records the sheet name actually used, so later code can find
                ' this sheet.
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers_" & Now.Millisecond
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try

            ' The recordset itself is the QueryTable source, and its rows land starting at A1 of
            ' the newly added active sheet.
            xlqt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ObjRst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh copies the recordset into the sheet. The connection is only closed after
            ' this, because the QueryTable reads through it.
            xlqt.Refresh()

            ObjCon.Close()
            ' Clearing the reference means the Finally block skips this connection on the normal
            ' path.
            ObjCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' This selects the header row from A1 across to the last filled cell on its right.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    .Select()
                End With
                Try
                    ' The $ strip on the selected headers runs only when msoffice holds exactly
                    ' "Excel.Application.14".
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try
                ' The three headers are written explicitly whatever the query returned, and the
                ' third uses an underscore.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary_Group"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected first so FreezePanes splits above it and the header stays in
                ' view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' If the first five cells of row 2 are all empty, the query returned no rows.
                    ' The whole grid is then cleared and replaced by a single message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                ' RCnt counts used rows including the header: 50 ledgers give 51, and the
                ' no-records case gives 1.
                RCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Errors from the connection or recordset stages end here. They are not passed to the
            ' caller, so the progress bar is the only sign that the run stopped.
            Call EndProgressBar()
        Finally
            Try
                ' A State of 0 is ADO's closed state, so only open objects are closed. Each close
                ' sits in its own Try so one failure cannot stop the other.
                If ObjRst IsNot Nothing AndAlso ObjRst.State <> 0 Then ObjRst.Close()
            Catch
            End Try
            Try
                If ObjCon IsNot Nothing AndAlso ObjCon.State <> 0 Then ObjCon.Close()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Choosing all vouchers forces the column-wise layout and locks GroupBox2. Leaving it unlocks
    ''' the group but still resets the layout to column-wise.
    ''' </summary>
    Private Sub Rb_AllVouchers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_AllVouchers.CheckedChanged
        If Rb_AllVouchers.Checked = True Then
            Rb_ColumnWise.Checked = True
            Rb_RowWise.Checked = False
            GroupBox2.Enabled = False
        Else
            GroupBox2.Enabled = True
            Rb_ColumnWise.Checked = True
            Rb_RowWise.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the all-vouchers handler for the Ext option set, using GroupBox5.
    ''' </summary>
    Private Sub Rb_Ext_CCVouchers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Ext_CCVouchers.CheckedChanged
        If Rb_Ext_CCVouchers.Checked = True Then
            Rb_Ext_ColWise.Checked = True
            Rb_Ext_RowWise.Checked = False
            GroupBox5.Enabled = False
        Else
            GroupBox5.Enabled = True
            Rb_Ext_ColWise.Checked = True
            Rb_Ext_RowWise.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' This only acts when the option becomes checked. GroupBox1 is re-enabled only by the monthly
    ''' transactions handler below.
    ''' </summary>
    Private Sub Rb_Monthly_CCVouchers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Monthly_CCVouchers.CheckedChanged
        If Rb_Monthly_CCVouchers.Checked = True Then
            M_Rb_Ext_ColWise.Checked = True
            M_Rb_Ext_RowWise.Checked = False
            GroupBox1.Enabled = False
        End If
    End Sub

    Private Sub Rb_Monthly_CCTransactions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Monthly_CCTransactions.CheckedChanged
        If Rb_Monthly_CCTransactions.Checked = True Then
            GroupBox1.Enabled = True
            M_Rb_Ext_ColWise.Checked = True
            M_Rb_Ext_RowWise.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Setting Rb_AllVouchers.Checked raises its CheckedChanged handler whenever the value actually
    ''' changes, so this click also updates the layout options.
    ''' </summary>
    Private Sub Chk_CCVouchers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Chk_CCVouchers.Click
        If Chk_CCVouchers.Checked = True Then
            Rb_AllVouchers.Checked = True
        ElseIf Chk_CCVouchers.Checked = False Then
            Rb_AllVouchers.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' This click mirrors the checkbox into Rb_Ext_CCVouchers, which in turn triggers that button's
    ''' CheckedChanged handler.
    ''' </summary>
    Private Sub Chk_Ext_CCVouchers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Chk_Ext_CCVouchers.Click
        If Chk_Ext_CCVouchers.Checked = True Then
            Rb_Ext_CCVouchers.Checked = True
        ElseIf Chk_Ext_CCVouchers.Checked = False Then
            Rb_Ext_CCVouchers.Checked = False
        End If
    End Sub

    Private Sub Chk_CostCentre_Ledgers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_CostCentre_Ledgers.CheckedChanged
        ' Whenever the box is checked, both branches enable the separate-sheets option, load the
        ' ledgers and select every item in Chk_Trans_Ledgers. The other two checkboxes do not
        ' change that outcome.
        If Chk_CostCentre_Ledgers.Checked = True And Chk_CC_Transactions.Checked = False And Chk_CCVouchers.Checked = False Then
            Chk_CCLedger_SepWorkSheets.Enabled = True
            Call LoadAllLedger()
            SelectAll(Chk_Trans_Ledgers)
        ElseIf Chk_CostCentre_Ledgers.Checked = True Then
            Chk_CCLedger_SepWorkSheets.Enabled = True
            Call LoadAllLedger()
            SelectAll(Chk_Trans_Ledgers)
        Else
            ' Unchecking only disables the separate-sheets option; the loaded ledger list and its
            ' selection are left as they are.
            Chk_CCLedger_SepWorkSheets.Enabled = False
        End If
    End Sub

End Class
