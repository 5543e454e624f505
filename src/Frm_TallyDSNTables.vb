' A form that reads the table and column catalog of an ODBC data source through ADOX and lets the
' user pick one table and some of its fields. It then fills Excel in one of two ways: by writing
' every table/field pair to a new worksheet, or by pulling the chosen fields' records into a new
' sheet through a QueryTable. Btn_LoadTable_Click must run first, because it fills the three
' parallel lists that the other handlers read by shared index. Load_FieldNamelist sets
' SelectedTblName from the checked table, and Btn_LoadRecords_Click uses that name in its query.
Imports WinExcel = Microsoft.Office.Interop.Excel
Imports System.Runtime.Remoting
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel

Public Class Frm_TallyDSNTables
    ''' <summary>
    ''' Holds one entry per table, in catalog order, filled by Btn_LoadTable_Click.
    ''' </summary>
    Dim Tbl_ArrayList As New ArrayList
    ''' <summary>
    ''' Holds one "table -:- field" key per column; index j here matches index j in FLdList and
    ''' TblList.
    ''' </summary>
    Dim Tbl_FldList As New ArrayList
    Dim FLdList As New ArrayList
    Dim TblList As New ArrayList
    Dim SelectedTblName As String = Nothing
    Private Sub Frm_TallyDSNTables_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
    Private Sub CheckedListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        Try
            Load_FieldNamelist()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the field list from the first checked table by matching its name plus the separator
    ''' as a prefix, so "Ledger" picks up "Ledger -:- Name" but not "LedgerX -:- Name". If no table
    ''' is checked, the list stays empty and SelectedTblName keeps its previous value.
    ''' </summary>
    Private Sub Load_FieldNamelist()
        Try

            CheckedListBox2.Items.Clear()
            Dim tblcntr As Integer = 0
            For i As Integer = 0 To CheckedListBox1.Items.Count - 1 Step 1
                If CheckedListBox1.GetItemChecked(i) Then
                    SelectedTblName = CheckedListBox1.Items(i).ToString
                    For j As Integer = 0 To Tbl_FldList.Count - 1 Step 1
                        If Tbl_FldList(j).ToString.StartsWith(CheckedListBox1.Items(i).ToString & " -:- ") Then
                            ' The display text comes from FLdList at the same index j, so it has
                            ' no table prefix.
                            CheckedListBox2.Items.Add(FLdList(j))
                        End If
                    Next
                    Lbl_TblFldCnt.Text = CheckedListBox2.Items.Count & " Fields Available"
                    ' Only one table is expected to be checked, so the scan stops at the first
                    ' one.
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck is raised before the new state is applied, so GetItemChecked here still shows the
    ''' old state, so the field list is loaded after the new state has been applied.
    ''' </summary>
    Private Sub CheckedListBox1_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        ' First check whether only one option can be checked
        If e.NewValue = CheckState.Checked Then
            ' Unchecking the other items raises ItemCheck again for each of them with an unchecked
            ' value, which skips this loop but queues another reload.
            For i As Integer = 0 To CheckedListBox1.Items.Count - 1 Step 1
                If i <> e.Index Then CheckedListBox1.SetItemChecked(i, False)
            Next

        End If
        ' BeginInvoke runs the reload after the handler returns, once the new check state is in
        ' place.
        Me.BeginInvoke(New MethodInvoker(AddressOf Load_FieldNamelist))

    End Sub

    ''' <summary>
    ''' Writes every table/field pair loaded from the catalog, not only the selected table's fields,
    ''' to a new sheet inserted after the active one.
    ''' </summary>
    Private Sub Btn_Export_Click(sender As Object, e As EventArgs) Handles Btn_Export.Click
        Try
            cDs = New DataSet
            DataGridView1.Rows.Clear()
            Dim FieldTable As New DataTable
            FieldTable.Columns.Add("Table Name", GetType(String))
            FieldTable.Columns.Add("Field Name", GetType(String))


            For j As Integer = 0 To TblList.Count - 1 Step 1
                FieldTable.Rows.Add(TblList(j), FLdList(j))
            Next
            cDs.Tables.Add(FieldTable)
            DataGridView1.DataSource = FieldTable.DefaultView
            Dim ExcelSheet As Object
            ' Passing the active sheet as the second argument (After) puts the new sheet to its
            ' right, and the new sheet becomes the active one.
            ExcelSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim tabname As String = GFName
            ' A rename failure is ignored, so the sheet keeps Excel's default name.
            Try
                Dim SheetName As String = ListOfSheetNames(tabname)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Catch ex As Exception
            End Try
            Dim i As Integer
            For i = 0 To cDs.Tables(0).Columns.Count - 1 Step 1
                ' The header row is written cell by cell, because the clipboard copy below leaves
                ' out the header text.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = cDs.Tables(0).Columns(i).ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim Excel As Object = xlSheet
            Excel.Range("A1", misValue).EntireRow.Font.Bold = True
            DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DataGridView1.SelectAll()
            Dim dataObj As String
            dataObj = TryCast(DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
            ' With two grid columns and, for example, 40 rows, the target is "A2:B41", so the
            ' paste starts just under the headers.
            Excel.Range("A2:" & ConvertToLetter(DataGridView1.ColumnCount) & DataGridView1.RowCount + 1, misValue).Select()
            Excel.Paste()
            Clipboard.Clear()
            Excel = Nothing
            ' After this release, the remaining formatting steps reach the sheet through
            ' Application.ActiveSheet instead of xlSheet.
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before FreezePanes keeps row 1, the header row, fixed while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = WinExcel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = WinExcel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Turns a 1-based column number into Excel letters for up to 702 columns (A to ZZ). For
    ''' example, 28 becomes 27, giving Chr(27 \ 26 + 64) = "A" and Chr(27 Mod 26 + 65) = "B", so
    ''' "AB". Numbers below 1 or above 702 return "-".
    ''' </summary>
    Private Function ConvertToLetter(ByVal num As Integer) As String
        num = num - 1
        If num < 0 Or num >= 702 Then Return "-"
        If num < 26 Then Return Chr(num + 65)
        Return Chr(num \ 26 + 64) & Chr(num Mod 26 + 65)
    End Function

    ''' <summary>
    ''' Any error from the release is swallowed, and the Finally block forces a garbage collection
    ''' whether or not the release succeeded.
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
    ''' Clears every list and rebuilds them from the catalog. Each column adds one entry to each of
    ''' the three parallel lists, so a column "$Name" of table "Ledger" yields "Ledger -:- Name",
    ''' "Name" and "Ledger" at the same index.
    ''' </summary>
    Private Sub Btn_LoadTable_Click(sender As Object, e As EventArgs) Handles Btn_LoadTable.Click
        Dim con As ADODB.Connection = Nothing
        Try
            con = New ADODB.Connection

            con.Open("DSN=TallyODBC_9000;", "", "", -1)

            Dim cats As New ADOX.Catalog
            Dim tbls As ADOX.Tables
            Dim cols As ADOX.Columns

            cats.ActiveConnection = con

            StartProgressBar()
            Dim cntr As Integer = 0
            tbls = cats.Tables()
            Tbl_FldList.Clear()
            FLdList.Clear()
            TblList.Clear()
            Tbl_ArrayList.Clear()
            CheckedListBox1.Items.Clear()
            For Each tbl As ADOX.Table In tbls
                cols = tbl.Columns
                For Each col As ADOX.Column In cols
                    ' "$" is stripped here for display; Btn_LoadRecords_Click puts it back when it
                    ' builds the query.
                    Tbl_FldList.Add(tbl.Name & " -:- " & col.Name.Replace("$", ""))
                    FLdList.Add(col.Name.Replace("$", ""))
                    TblList.Add(tbl.Name)
                Next
                Tbl_ArrayList.Add(tbl.Name)
                CheckedListBox1.Items.Add(tbl.Name)
                cntr = cntr + 1
            Next
            Lbl_TblCnt.Text = cntr & " Tables Available"
            ' This throws when the catalog has no tables, which sends control to the handler
            ' below.
            CheckedListBox1.SetItemChecked(0, True)
            ' Called directly so the field list fills at once; the ItemCheck raised by
            ' SetItemChecked queues the same reload again.
            Load_FieldNamelist()
            EndProgressBar()
            con.Close()
        Catch ex As Exception
            EndProgressBar()
            ' The connection is closed only when it was opened (a State other than zero).
            If con IsNot Nothing AndAlso con.State <> 0 Then con.Close()
            MessageBox.Show("Cannot able to connect Tally. Please check Tally is open or not.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a query over the checked fields of SelectedTblName, binds the recordset to a
    ''' QueryTable at A1 of a new sheet, and saves the workbook.
    ''' </summary>
    Private Sub Btn_LoadRecords_Click(sender As Object, e As EventArgs) Handles Btn_LoadRecords.Click
        Try
            Dim m_qt As QueryTable
            Dim objCn As Object = Nothing, objRec As Object = Nothing
            objCn = CreateObject("ADODB.Connection")
            objCn.Open("DSN=TallyODBC_9000;")
            objRec = CreateObject("ADODB.Recordset")
            objRec.CursorLocation = 3
            Dim CntR As Integer = 1
            Dim FIELDS As String = Nothing
            Dim FLCntr As Integer = 0


            ' With no field checked FIELDS stays Nothing, TrimEnd throws, and the outer handler
            ' shows the error.
            For CntR = 0 To CheckedListBox2.Items.Count - 1 Step 1
                If CheckedListBox2.GetItemChecked(CntR) Then
                    FLCntr = FLCntr + 1
                    ' Each field becomes "[$X] as [X] ,", so checking Name and Parent gives
                    ' "[$Name] as [Name] ,[$Parent] as [Parent]" once the trailing comma is
                    ' trimmed.
                    FIELDS = FIELDS & "[$" & CheckedListBox2.Items(CntR).ToString & "] as [" & CheckedListBox2.Items(CntR).ToString & "] ,"
                End If
            Next
            FIELDS = FIELDS.TrimEnd(","c)

            Try
                ' A failed query is shown and exits before any sheet is added.
                objRec.Open("Select " & FIELDS & " from " & SelectedTblName & "" & "", objCn, 1, 3)
            Catch ex As Exception
                objCn.Close()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = SelectedTblName
            Catch ex As Exception
                ' When the table name is rejected as a sheet name, the current minute is appended,
                ' for example "Ledger_37". If this fallback also fails, the outer handler reports
                ' the error, and the new sheet is left in place.
                Globals.ThisAddIn.Application.ActiveSheet.Name = SelectedTblName & "_" & Now.Minute
            End Try

            m_qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRec, _
                   Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' Refresh pulls the rows into the sheet, with the column aliases as the header row.
            m_qt.Refresh()
            objRec.Close()
            objCn.Close()
            objCn = Nothing
            Try
                ' Alerts are turned off so that Save shows no prompts, and they are turned back on
                ' in both the success and the failure path.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the header row from A1 to its last filled cell to the right, so that the
                ' Replace below affects only the headers.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                With Globals.ThisAddIn.Application.Selection
                    .Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex2 As Exception
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub Chk_SelectAllFields_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAllFields.CheckedChanged
        ' Sets every field's check state to match the checkbox. Reloading the field list does not
        ' reset this checkbox.
        If Chk_SelectAllFields.Checked Then
            For i As Integer = 0 To CheckedListBox2.Items.Count - 1 Step 1
                CheckedListBox2.SetItemChecked(i, True)
            Next
        Else
            For i As Integer = 0 To CheckedListBox2.Items.Count - 1 Step 1
                CheckedListBox2.SetItemChecked(i, False)
            Next
        End If
    End Sub
End Class
