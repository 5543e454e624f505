' Handles the option and company choices on a form for multi-company trial balances, and prepares
' sheets of the active Excel workbook to be appended. The checkbox and radio handlers keep the
' display options, the company list and the append/consolidate choices in step with each other.
' appendws lists the non-empty sheets, builds bracketed field lists from the first sheet's header
' row into shared variables, and sets tabname and TB_FilePath before calling Multi_TB_AppendFiles.
' Fetch_Matching_Sheets_And_Load_in_CheckBox reads tabname, which appendws sets, and compares each
' candidate sheet's columns against it over an ACE OLE DB connection. DeleteBlankWorksheets and
' GetNewXMLFile are separate helpers for cleaning a workbook and writing XML.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Mirrors the master box onto all six display options, so one click ticks or clears them
    ''' together; the ElseIf is the plain unchecked case.
    ''' </summary>
    Private Sub chk_selectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked Then
            Me.Chk_ShowOpBal.Checked = True
            Me.Chk_ShowClBal.Checked = True
            Me.Chk_ShowTrans.Checked = True
            Me.Chk_ShowPerc.Checked = True
            Me.Chk_Parent.Checked = True
            Me.Chk_PriGroup.Checked = True
        ElseIf Not Chk_SelectAll.Checked Then
            Me.Chk_ShowOpBal.Checked = False
            Me.Chk_ShowClBal.Checked = False
            Me.Chk_ShowTrans.Checked = False
            Me.Chk_ShowPerc.Checked = False
            Me.Chk_Parent.Checked = False
            Me.Chk_PriGroup.Checked = False

        End If
    End Sub
    ''' <summary>
    ''' Selecting every company also reveals the multi-company options and pre-ticks them; clearing
    ''' it unselects every company and hides Append, Consolidate and the include-all box again.
    ''' </summary>
    Private Sub chk_SelectAllCompanies_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SelectAllCompanies.CheckedChanged
        If chk_SelectAllCompanies.Checked Then
            T_CAAT.GlobalVariable1.SelectAll(Me.Clb_ListOfCompanies)
            Me.Chk_Append.Visible = True
            Me.Chk_Append.Checked = True
            Me.chk_Consolidate.Visible = True
            Me.chk_Consolidate.Checked = True
            Me.chk_consCount.Visible = True
            Me.chk_consCount.Checked = True
            Me.Chk_SelectAllInclude.Visible = True
            Me.Chk_SelectAllInclude.Checked = True
        Else
            T_CAAT.GlobalVariable1.UnSelectAll(Me.Clb_ListOfCompanies)
            Me.Chk_Append.Checked = False
            Me.Chk_Append.Visible = False
            Me.chk_Consolidate.Checked = False
            Me.chk_Consolidate.Visible = False
            Me.Chk_SelectAllInclude.Checked = False
            Me.Chk_SelectAllInclude.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Append, Consolidate and the include-all box make sense only when two or more companies are
    ''' ticked, so with zero or one they are hidden.
    ''' </summary>
    Private Sub Clb_ListOfCompanies_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Clb_ListOfCompanies.SelectedIndexChanged
        If Clb_ListOfCompanies.CheckedItems.Count > 1 Then
            Me.Chk_Append.Visible = True
            Me.chk_Consolidate.Visible = True
            Me.Chk_SelectAllInclude.Visible = True
        Else
            Me.Chk_Append.Visible = False
            Me.chk_Consolidate.Visible = False
            Me.Chk_SelectAllInclude.Visible = False
        End If
        ' Assigning Checked raises that box's handler only when the value changes. When clearing
        ' it, the handler is detached so the other companies keep their ticks.
        If Clb_ListOfCompanies.Items.Count = Clb_ListOfCompanies.CheckedItems.Count Then
            chk_SelectAllCompanies.Checked = True
        Else
            RemoveHandler chk_SelectAllCompanies.CheckedChanged, AddressOf chk_SelectAllCompanies_CheckedChanged
            chk_SelectAllCompanies.Checked = False
            AddHandler chk_SelectAllCompanies.CheckedChanged, AddressOf chk_SelectAllCompanies_CheckedChanged
        End If
    End Sub

    ''' <summary>
    ''' Releases a COM reference from Excel interop; a failed release is swallowed, and GC.Collect
    ''' runs in every case so released wrappers are cleaned up promptly.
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
    ''' Writes XmlStr to test_Db.XML under pfFolderPath\PRISAREX\T_CAAT after dropping every line
    ''' that holds a UDF tag. A failure to write is passed on to the caller.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            ' A failed delete is ignored here because WriteAllLines below replaces the file
            ' anyway, and any error it raises reaches the caller.
            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' CRLF is listed first so a Windows line break splits once; "a" CRLF "b" gives two
            ' lines, not a blank line between them.
            Dim theArray() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim toList As New List(Of String)(theArray)

            ' Walking backwards lets RemoveAt drop a line without shifting the lines still to be
            ' checked.
            For i As Integer = toList.Count - 1 To 0 Step -1
                If toList(i).Contains("<UDF:") Or toList(i).Contains("</UDF:") Then
                    toList.RemoveAt(i)
                End If

            Next

            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", toList)
        Catch ex As Exception
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' Removing the two grouping entries before adding them keeps exactly one copy of each, however
    ''' often this radio button is checked.
    ''' </summary>
    Private Sub Rb_LedgerwithGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_LedgerwithGroup.CheckedChanged
        If Rb_LedgerwithGroup.Checked Then
            ' The first ordering entry is selected before the list changes, so the selection stays
            ' on an entry that is never removed.
            Cbo_OrderBy.SelectedIndex = 0
            Try
                Cbo_OrderBy.Items.Remove("Parent")
                Cbo_OrderBy.Items.Remove("Primary Group")
            Catch ex As Exception
            End Try
            Cbo_OrderBy.Items.Add("Parent")
            Cbo_OrderBy.Items.Add("Primary Group")
            Chk_Parent.Visible = True
            Chk_PriGroup.Visible = True

        Else
            ' Without the ledger-with-group layout, ordering by Parent or Primary Group and
            ' showing those columns are not offered.
            Cbo_OrderBy.Items.Remove("Parent")
            Cbo_OrderBy.Items.Remove("Primary Group")
            Chk_Parent.Visible = False
            Chk_PriGroup.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Deletes every sheet whose used range is one cell or less. A blank sheet reports A1 as its
    ''' used range, so that cell must also be empty. The last sheet is always kept.
    ''' </summary>
    Private Sub DeleteBlankWorksheets(ByVal xlWorkBook As Microsoft.Office.Interop.Excel.Workbook)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Turning alerts off stops Excel from asking for confirmation on each Delete call.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim WsCount As Integer = xlWorkBook.Worksheets.Count
        ' Deleting from the last sheet backwards keeps the indexes of the sheets not yet visited
        ' valid.
        For i As Integer = WsCount To 1 Step -1
            Dim Wssheet As Microsoft.Office.Interop.Excel.Worksheet = xlWorkBook.Worksheets.Item(i)
            ' CountLarge avoids overflow on very large used ranges; AndAlso means CountA runs only
            ' on ranges of one cell, and the count check stops the last sheet being deleted.
            If Convert.ToInt64(Wssheet.UsedRange.CountLarge) <= 1 AndAlso Globals.ThisAddIn.Application.WorksheetFunction.CountA(Wssheet.UsedRange) = 0 AndAlso xlWorkBook.Worksheets.Count > 1 Then
                Wssheet.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists the non-empty sheets, builds the field lists from the first one's header row, and
    ''' hands off to Multi_TB_AppendFiles. Any exception is shown in a message and closes the form.
    ''' </summary>
    Private Sub appendws()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Shared state is reset first: the two field strings and AppendSecTblList start empty for
        ' this run.
        T_CAAT.GlobalVariable1.StartMTB_Append()
        Try
            gReFirstFld = ""
            gReSecFld = ""
            T_CAAT.GlobalVariable1.AppendSecTblList = New ArrayList
            Dim SelCnt As Integer = 0
            Dim ws As Object = Nothing
            Dim SheetNamesArr As New ArrayList
            For Each ws In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                ' Same cell-count test as DeleteBlankWorksheets.
                If Convert.ToInt64(ws.UsedRange.CountLarge) <= 1 Then Continue For

                Dim sheetname As String = ws.Name
                ChkLB_AppendFiles.Items.Add(sheetname)
                SheetNamesArr.Add(sheetname)
            Next
            ' The first listed sheet becomes the primary sheet whose header row defines the
            ' fields; if no sheet is listed this index throws and the outer Catch reports it.
            Globals.ThisAddIn.Application.Sheets(SheetNamesArr(0).ToString).Activate()
            Dim sheetnaem_ As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim sel_SheetName As String
            ' Each listed sheet is stored with a trailing $, the OLE DB table-name form, e.g.
            ' Sheet1 becomes Sheet1$.
            For idx As Integer = 0 To ChkLB_AppendFiles.Items.Count - 1
                sel_SheetName = ChkLB_AppendFiles.Items.Item(idx).ToString & "$"
                SelCnt += 1
                AppendSecTblList.Add(sel_SheetName)
            Next
            If SelCnt = 0 Then
                EndProgressBar()
                MessageBox.Show("Please select at least one secondary file to Append Files", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                Me.DialogResult = DialogResult.None
                Return
            End If
            Try
                ' Row 1 is treated as the header row; empty header cells are skipped, and the
                ' names are added to PriFileFldOrder, which is not cleared here.
                For iCol As Object = 1 To Globals.ThisAddIn.Application.Worksheets(sheetnaem_).UsedRange.Columns.Count
                    If Globals.ThisAddIn.Application.Worksheets(sheetnaem_).Cells(1, iCol).value Is Nothing Then
                    Else
                        PriFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets(sheetnaem_).Cells(1, iCol).value)
                    End If
                Next
            Catch ex As Exception

            End Try


            ' Example: headers Name, Amount, sc_no give gReSecFld "[Name],[Amount],[sc_no]," and
            ' gReFirstFld "a.[Name],a.[Amount],a.[sc_no],".
            For aa As Integer = 0 To PriFileFldOrder.Count - 1
                gReSecFld = gReSecFld & "[" & PriFileFldOrder(aa) & "],"
                gReFirstFld = gReFirstFld & "a.[" & PriFileFldOrder(aa) & "],"

            Next
            ' Drops the trailing comma; with no headers at all the length is zero, Substring
            ' throws and the outer Catch reports it.
            gReSecFld = gReSecFld.Substring(0, gReSecFld.Length - 1)
            gReFirstFld = gReFirstFld.Substring(0, gReFirstFld.Length - 1)

            ' The first Replace removes sc_no when another field follows it, the second when it is
            ' last; the example above becomes "[Name],[Amount]", while gReFirstFld keeps
            ' a.[sc_no].
            gReSecFld = gReSecFld.Replace("[sc_no],", vbNullString).Replace(",[sc_no]", vbNullString)

            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' TB_FilePath and tabname are shared with Multi_TB_AppendFiles; tabname also serves as
            ' the reference table when Fetch_Matching_Sheets_And_Load_in_CheckBox compares
            ' columns.
            TB_FilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            tabname = sheetnaem_ & "$"
            T_CAAT.GlobalVariable1.Multi_TB_AppendFiles()
            EnableDisableMenuAfterExcelView()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            Globals.ThisAddIn.Application.DisplayFormulaBar = True
            EndProgressBar()
            Me.Close()
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
        Catch ex As Exception
            ' On any failure screen updating is restored before the message, since it was switched
            ' off at the start.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            Exit Sub
        End Try
        Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault


    End Sub
    ''' <summary>
    ''' For each sheet name in cboAppendSecondaryFile, reads its header row, opens the workbook
    ''' through ACE OLE DB, and lists the sheet in ChkLB_AppendFiles only when its column count and
    ''' sorted column names match the reference list. Sheets that fail or do not match are skipped
    ''' quietly.
    ''' </summary>
    Private Sub Fetch_Matching_Sheets_And_Load_in_CheckBox()
        Dim r As Integer
        AppendTBlList.Clear()
        Try
            For i As Integer = 0 To cboAppendSecondaryFile.Items.Count - 1
                ' SecFileFldOrder holds only the current sheet's header row, in sheet order, so it
                ' is reset for each candidate.
                SecFileFldOrder.Clear()
                Dim cn As OleDbConnection = Nothing
                Try
                    For iCol As Object = 1 To Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.Items(i).ToString).UsedRange.Columns.Count
                        If Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.Items(i).ToString).Cells(1, iCol).value Is Nothing Then
                        Else
                            SecFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.Items(i).ToString).Cells(1, iCol).value)
                        End If
                    Next
                    lstSelFlds.Items.Clear()
                    PriLst.Clear()
                    Seclst.Clear()
                    cn = New OleDbConnection()
                    Dim dtColumn As New DataTable()
                    Dim secdtColumn As New DataTable()
                    Dim dtTable As New DataTable()

                    ' HDR=YES makes the first row supply the column names that the schema queries
                    ' below return.
                    cn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    cn.Open()


                    dtTable = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})
                    setabname = cboAppendSecondaryFile.Items(i).ToString
                    ' Names with spaces, a leading digit or symbol, or certain punctuation are
                    ' quoted for OLE DB: "Sales North" becomes 'Sales North$', "1Q" becomes '1Q$',
                    ' and "Ledger" becomes Ledger$.
                    If setabname.Contains(" ") Then
                        setabname = "'" & setabname & "$'"
                    ElseIf setabname.StartsWith("1") Or setabname.StartsWith("2") Or setabname.StartsWith("3") Or setabname.StartsWith("4") Or setabname.StartsWith("5") Or setabname.StartsWith("6") Or setabname.StartsWith("7") Or setabname.StartsWith("8") Or setabname.StartsWith("9") Then
                        setabname = "'" & setabname & "$'"
                    ElseIf setabname.StartsWith("@") Or setabname.StartsWith("!") Or setabname.StartsWith("#") Or setabname.StartsWith("$") Or setabname.StartsWith("%") Or setabname.StartsWith("^") Or setabname.StartsWith("&") Or setabname.StartsWith("*") Or setabname.StartsWith("`") Then
                        setabname = "'" & setabname & "$'"
                    ElseIf setabname.Contains("-") Or setabname.Contains(".") Or setabname.Contains(",") Or setabname.Contains("@") Or setabname.Contains("!") Or setabname.Contains("#") Or setabname.Contains("$") Or setabname.Contains("%") Or setabname.Contains("^") Or setabname.Contains("&") Or setabname.Contains("*") Or setabname.Contains("`") Then
                        setabname = "'" & setabname & "$'"
                    Else
                        setabname = setabname & "$"
                    End If

                    dtColumn = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, setabname, Nothing})

                    Dim ColumnCount As Integer = dtColumn.Rows.Count

                    ' The same column query is run against tabname, so a candidate goes on only
                    ' when it has as many columns as the reference sheet.
                    secdtColumn = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})

                    Dim seccolcount As Integer = secdtColumn.Rows.Count
                    If seccolcount = ColumnCount Then
                        ' PriLst is the reference list of field names taken from
                        ' lstRelationAppendFiles; Seclst collects the candidate's names of the
                        ' recognised data types.
                        For iLst As Integer = 0 To lstRelationAppendFiles.Items.Count - 1
                            PriLst.Add(lstRelationAppendFiles.Items(iLst))
                        Next
                        For nRow = 0 To dtColumn.Rows.Count - 1

                            If dtTable.Rows.Item(r).Item("TABLE_TYPE").ToString = "TABLE" Then
                                Dim DataTyp = dtColumn.Rows(nRow)("DATA_TYPE")
                                If DataTyp = 130 OrElse DataTyp = 201 OrElse DataTyp = 129 OrElse DataTyp = 202 Then
                                    'TextBox
                                    Seclst.Add(dtColumn.Rows(nRow)("COLUMN_NAME").ToString)
                                ElseIf DataTyp = 3 OrElse DataTyp = 4 OrElse DataTyp = 2 OrElse DataTyp = 14 OrElse DataTyp = 5 OrElse DataTyp = 131 OrElse DataTyp = 16 OrElse DataTyp = 21 OrElse DataTyp = 19 OrElse DataTyp = 18 OrElse DataTyp = 17 OrElse DataTyp = 20 Then
                                    'Number
                                    Seclst.Add(dtColumn.Rows(nRow)("COLUMN_NAME").ToString)
                                ElseIf DataTyp = 7 OrElse DataTyp = 133 OrElse DataTyp = 135 OrElse DataTyp = 131 Then
                                    'Date Time
                                    Seclst.Add(dtColumn.Rows(nRow)("COLUMN_NAME").ToString)

                                ElseIf DataTyp = 6 Then
                                    'Money
                                    Seclst.Add(dtColumn.Rows(nRow)("COLUMN_NAME").ToString)
                                    ' Columns of the Money type are also recorded in AppField,
                                    ' which is not cleared in this method.
                                    AppField.Add(dtColumn.Rows(nRow)("COLUMN_NAME").ToString)
                                End If

                            End If
                        Next
                        ' Both lists are sorted so that a position-by-position comparison ignores
                        ' column order.
                        PriLst.Sort()
                        Seclst.Sort()

                        ' The first mismatch jumps to NextSheet and skips the sheet; when the
                        ' comparison reaches the last reference name with both last names equal,
                        ' lstSelFlds is filled with the candidate's names. An index past the end
                        ' of Seclst throws and is absorbed by the inner Catch.
                        For i1 As Integer = 0 To PriLst.Count - 1
                            If PriLst(i1) = Seclst(i1) Then
                                If PriLst(i1) = PriLst(PriLst.Count - 1) And PriLst(PriLst.Count - 1) = Seclst(Seclst.Count - 1) Then
                                    lstSelFlds.Items.Clear()
                                    For j As Integer = 0 To Seclst.Count - 1
                                        lstSelFlds.Items.Add(Seclst(j))
                                    Next
                                End If
                            Else

                                GoTo NextSheet
                            End If
                        Next

                        ' A full match is recognised by lstSelFlds holding as many names as
                        ' PriLst; the list is then refilled with the sheet's header order for
                        ' display.
                        If lstSelFlds.Items.Count = PriLst.Count Then
                            ChkLB_AppendFiles.Items.Add(cboAppendSecondaryFile.Items(i).ToString)
                            lstSelFlds.Items.Clear()
                            For iss As Integer = 0 To SecFileFldOrder.Count - 1
                                lstSelFlds.Items.Add(SecFileFldOrder(iss).ToString)
                            Next
                        End If
                        ' setabname is recorded once per sheet; a repeat only triggers the notice
                        ' and is not added again.
                        If AppendTBlList.Contains(setabname) Then
                            MessageBox.Show("Selected file has already been selected", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            AppendTBlList.Add(setabname)
                        End If
                    Else
                        Continue For
                    End If
                Catch ex As Exception

                Finally
                    ' The connection is closed for each sheet in Finally, so one that fails or is
                    ' skipped does not leave it open.
                    If cn IsNot Nothing Then cn.Close()
                End Try
NextSheet:
            Next
        Catch ex As Exception
        End Try

    End Sub
End Class
