' Handles the two sheet pickers used to append one worksheet of the open workbook onto another.
' Picking the primary sheet does four things: it records the sheet's header order through Excel
' interop, reads its column schema through an ACE OLE DB connection on the workbook path s, files
' the columns into the shared gCF type lists, and offers the remaining sheets as secondaries.
' Picking a secondary sheet checks that its column count and sorted column names equal the
' primary's, then queues it in AppendTBlList and the checked list. The secondary handler reads
' tabname and lstRelationAppendFiles, so a primary must be chosen first.
Imports System.Data.OleDb

Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

    Private Sub cboAppendPrimaryFile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAppendPrimaryFile.SelectedIndexChanged
        Try
            ' Every shared list is reset so that choosing a different primary never mixes in
            ' fields from the previous one.
            PriFileFldOrder.Clear()

            EmptyGlobalVariables()

            gCFNum.Clear()
            gCFDate.Clear()
            gCFMoney.Clear()
            gCFStr.Clear()
            gCFAllFields.Clear()

            Dim LRow, r As Object

            Try
                ' The used range's column count bounds the scan of row 1. Non-empty header cells
                ' are collected left to right, so PriFileFldOrder keeps the sheet's visible column
                ' order, not the schema's.
                LRow = Globals.ThisAddIn.Application.Worksheets(cboAppendPrimaryFile.SelectedItem.ToString).UsedRange.Columns.Count

                For r = 1 To LRow

                    If Globals.ThisAddIn.Application.Worksheets(cboAppendPrimaryFile.SelectedItem.ToString).Cells(1, r).value IsNot Nothing Then

                        PriFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets(cboAppendPrimaryFile.SelectedItem.ToString).Cells(1, r).value)
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Any interop failure above is swallowed, leaving PriFileFldOrder with whatever
            ' headers were read before the error.
            lstRelationAppendFiles.Items.Clear()
            PriLst.Clear()
            Seclst.Clear()

            Dim Co As New OleDbConnection
            Dim objDataTable As New DataTable
            Dim ColDataTable As New DataTable
            Dim FetchTypDataTable As New DataTable

            ' HDR=YES makes row 1 the column names, so the schema's COLUMN_NAME values line up
            ' with the header cells read above.
            Co = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;" & "Data Source=" & s & ";" & "Extended Properties=""Excel 12.0;HDR=YES;""")
            Co.Open()

            tabname = cboAppendPrimaryFile.SelectedItem.ToString

            ' Jet addresses a sheet as Name$ and needs quotes around awkward names: "Ledger"
            ' becomes Ledger$, while "Sales 2020" or "3Q" become 'Sales 2020$' and '3Q$'.
            If tabname.Contains(" ") Then
                tabname = "'" & tabname & "$" & "'"
            ElseIf tabname.StartsWith("1") Or tabname.StartsWith("2") Or tabname.StartsWith("3") Or tabname.StartsWith("4") Or tabname.StartsWith("5") Or tabname.StartsWith("6") Or tabname.StartsWith("7") Or tabname.StartsWith("8") Or tabname.StartsWith("9") Then
                tabname = "'" & tabname & "$" & "'"
            ElseIf tabname.StartsWith("@") Or tabname.StartsWith("!") Or tabname.StartsWith("#") Or tabname.StartsWith("$") Or tabname.StartsWith("%") Or tabname.StartsWith("^") Or tabname.StartsWith("&") Or tabname.StartsWith("*") Or tabname.StartsWith("`") Then
                tabname = "'" & tabname & "$" & "'"
            ElseIf tabname.Contains("-") Or tabname.Contains(".") Or tabname.Contains(",") Or tabname.Contains("@") Or tabname.Contains("!") Or tabname.Contains("#") Or tabname.Contains("$") Or tabname.Contains("%") Or tabname.Contains("^") Or tabname.Contains("&") Or tabname.Contains("*") Or tabname.Contains("`") Then
                tabname = "'" & tabname & "$" & "'"
            Else
                tabname = tabname & "$"
            End If

            objDataTable = Co.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})

            Dim k As Integer

            ' The third restriction is TABLE_NAME, so only the selected sheet's columns come back.
            ColDataTable = Co.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})
            Dim x, i As Integer
            i = ColDataTable.Rows.Count

            ' k keeps the index of the matching table row; if no name matches, it stays 0 and the
            ' first table row's TABLE_TYPE decides below.
            For x = 0 To objDataTable.Rows.Count - 1
                If objDataTable.Rows(x)("TABLE_NAME").ToString = tabname Then k = x
            Next
            For x = 0 To ColDataTable.Rows.Count - 1
                If objDataTable.Rows(k)("TABLE_TYPE").ToString = "TABLE" Then
                    Dim FetchId1 As Object = ColDataTable.Rows(x)("DATA_TYPE")

                    ' Each column lands in PriLst, gCFAllFields and exactly one type list
                    ' according to its DATA_TYPE code; a code listed in no branch leaves the
                    ' column out of every list.
                    If FetchId1 = 130 Or FetchId1 = 201 Or FetchId1 = 129 Or FetchId1 = 202 Then

                        'Next add into vouch list all char fields in excel

                        PriLst.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                        gCFStr.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                    ElseIf FetchId1 = 3 Or FetchId1 = 4 Or FetchId1 = 2 Or FetchId1 = 14 Or FetchId1 = 5 Or FetchId1 = 131 Or FetchId1 = 16 Or FetchId1 = 21 Or FetchId1 = 19 Or FetchId1 = 18 Or FetchId1 = 17 Or FetchId1 = 20 Then
                        PriLst.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                        gCFNum.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)

                    ElseIf FetchId1 = 7 Or FetchId1 = 133 Or FetchId1 = 135 Or FetchId1 = 131 Then
                        '7 indicates datatype Date, 133-DBtype Date, Datetime
                        'Next add into vouch list all Date fields in excel
                        PriLst.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                        gCFDate.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                    ElseIf FetchId1 = 6 Then
                        'DT_Cy
                        PriLst.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                        gCFMoney.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                    End If
                End If
            Next
            Co.Close()

            ' lstRelationAppendFiles becomes the primary's field list, which the secondary handler
            ' later copies back into PriLst.
            For d As Integer = 0 To PriLst.Count - 1
                lstRelationAppendFiles.Items.Add(PriLst(d))
            Next

            cboAppendSecondaryFile.Items.Clear()

            ' The $ and quote marks are stripped for display, so 'My Sheet$' is offered as My
            ' Sheet.
            For l As Integer = 0 To AvailableSheets.Count - 1
                Dim SheetName As String = AvailableSheets(l)
                SheetName = SheetName.Replace("$", "")
                SheetName = SheetName.Replace("'", "")
                cboAppendSecondaryFile.Items.Add(SheetName)
            Next

            ' The primary sheet is removed so it cannot be appended to itself.
            cboAppendSecondaryFile.Items.Remove(cboAppendPrimaryFile.SelectedItem.ToString)

            ChkLB_AppendFiles.Items.Clear()
            lstSelFlds.Items.Clear()

            'End of Recording Primary Fields

            Fetch_Matching_Sheets_And_Load_in_CheckBox()

            ' The message is shown only when no matching sheet was loaded into the checked list.
            If ChkLB_AppendFiles.Items.Count = 0 Then
                MessageBox.Show("No Matching files available to Append", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Validates a candidate sheet against the primary and, if it fits, adds it to the append
    ''' queue.
    ''' </summary>
    Private Sub cboAppendSecondaryFile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAppendSecondaryFile.SelectedIndexChanged
        SecFileFldOrder.Clear()

        Dim LRow, r As Object
        Try
            'Last Col Read

            LRow = Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.SelectedItem.ToString).UsedRange.Columns.Count

            For r = 1 To LRow

                ' As for the primary, blank header cells are skipped and errors are swallowed, so
                ' SecFileFldOrder may be partial.
                If Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.SelectedItem.ToString).Cells(1, r).value IsNot Nothing Then

                    SecFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.SelectedItem.ToString).Cells(1, r).value)

                End If

            Next
        Catch ex As Exception

        End Try

        lstSelFlds.Items.Clear()
        PriLst.Clear()
        Seclst.Clear()

        Dim Co As New OleDbConnection
        Dim objDataTable As New DataTable
        Dim ColDataTable As New DataTable
        Dim SecTable As New DataTable
        Co = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;" & "Data Source=" & s & ";" & "Extended Properties=""Excel 12.0;HDR=YES;""")

        Co.Open()
        Try

        'Before checking the field names, check the fields in both the tables to compare them .
        objDataTable = Co.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})

        ' The same quoting rules as for tabname apply, so names stored in AppendTBlList are
        ' compared in one consistent form.
        setabname = cboAppendSecondaryFile.SelectedItem

        If setabname.Contains(" ") Then
            setabname = "'" & setabname & "$" & "'"
        ElseIf setabname.StartsWith("1") Or setabname.StartsWith("2") Or setabname.StartsWith("3") Or setabname.StartsWith("4") Or setabname.StartsWith("5") Or setabname.StartsWith("6") Or setabname.StartsWith("7") Or setabname.StartsWith("8") Or setabname.StartsWith("9") Then
            setabname = "'" & setabname & "$" & "'"
        ElseIf setabname.StartsWith("@") Or setabname.StartsWith("!") Or setabname.StartsWith("#") Or setabname.StartsWith("$") Or setabname.StartsWith("%") Or setabname.StartsWith("^") Or setabname.StartsWith("&") Or setabname.StartsWith("*") Or setabname.StartsWith("`") Then
            setabname = "'" & setabname & "$" & "'"
        ElseIf setabname.Contains("-") Or setabname.Contains(".") Or setabname.Contains(",") Or setabname.Contains("@") Or setabname.Contains("!") Or setabname.Contains("#") Or setabname.Contains("$") Or setabname.Contains("%") Or setabname.Contains("^") Or setabname.Contains("&") Or setabname.Contains("*") Or setabname.Contains("`") Then
            setabname = "'" & setabname & "$" & "'"
        Else
            setabname = setabname & "$"
        End If

        ColDataTable = Co.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, setabname, Nothing})
        Dim x, i, k, n As Integer
        i = ColDataTable.Rows.Count

        ' Despite its name, SecTable holds the primary sheet's columns, fetched through tabname
        ' set by the primary handler; k is the primary column count.
        SecTable = Co.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})
        k = SecTable.Rows.Count

        ' The counts cover every schema column, including any whose type code falls in no branch
        ' below.
        If k = i Then
            For c As Integer = 0 To lstRelationAppendFiles.Items.Count - 1
                PriLst.Add(lstRelationAppendFiles.Items(c))
            Next

            ' Seclst collects the secondary's column names for each type code the primary handler
            ' also recognises.
            For x = 0 To ColDataTable.Rows.Count - 1
                If objDataTable.Rows(n)("TABLE_TYPE").ToString = "TABLE" Then
                    Dim FetchId1 As Object = ColDataTable.Rows(x)("DATA_TYPE")

                    If FetchId1 = 130 Or FetchId1 = 201 Or FetchId1 = 129 Or FetchId1 = 202 Then
                        Seclst.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                    ElseIf FetchId1 = 3 Or FetchId1 = 4 Or FetchId1 = 2 Or FetchId1 = 14 Or FetchId1 = 5 Or FetchId1 = 131 Or FetchId1 = 16 Or FetchId1 = 21 Or FetchId1 = 19 Or FetchId1 = 18 Or FetchId1 = 17 Or FetchId1 = 20 Then
                        Seclst.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                    ElseIf FetchId1 = 7 Or FetchId1 = 133 Or FetchId1 = 135 Or FetchId1 = 131 Then
                        '7 indicates datatype Date, 133-DBtype Date, Datetime
                        Seclst.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                    ElseIf FetchId1 = 6 Then
                        Seclst.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                        ' Currency columns are also appended to AppField, which this handler never
                        ' clears.
                        AppField.Add(ColDataTable.Rows(x)("COLUMN_NAME").ToString)
                    End If
                End If
            Next

            ' Sorting makes the comparison independent of column order: primary Name, Amount, Date
            ' and secondary Date, Name, Amount both become Amount, Date, Name.
            PriLst.Sort()
            Seclst.Sort()

            For f As Integer = 0 To PriLst.Count - 1
                ' Any position where the sorted names differ, or where Seclst runs out, aborts
                ' with a mismatch message.
                If f < Seclst.Count AndAlso PriLst(f) = Seclst(f) Then
                    ' lstSelFlds is filled with Seclst only once the loop reaches the last primary
                    ' name and the two last names agree.
                    If PriLst(f) = PriLst(PriLst.Count - 1) And PriLst(PriLst.Count - 1) = Seclst(Seclst.Count - 1) Then
                        lstSelFlds.Items.Clear()
                        For s As Integer = 0 To Seclst.Count - 1
                            lstSelFlds.Items.Add(Seclst(s))
                        Next
                    End If
                Else
                    MessageBox.Show("Column Names Mismatch", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Co.Close()
                    Exit Sub
                End If
            Next
        Else
            MessageBox.Show("Number of Fields are not the same", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Co.Close()
            Exit Sub
        End If

        ' On a full match, the sorted names are replaced with the secondary's header order from
        ' row 1.
        If lstSelFlds.Items.Count = PriLst.Count Then
            lstSelFlds.Items.Clear()
            For t As Integer = 0 To SecFileFldOrder.Count - 1
                lstSelFlds.Items.Add(SecFileFldOrder(t).ToString)
            Next
        End If

        ' A duplicate pick only shows a message; otherwise the sheet is queued in both
        ' AppendTBlList and the checked list.
        If AppendTBlList.Contains(setabname) Then
            MessageBox.Show("Selected file has already been selected", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            AppendTBlList.Add(setabname)

            ChkLB_AppendFiles.Items.Add(cboAppendSecondaryFile.SelectedItem.ToString)

            ' Every queued sheet, including earlier ones, is re-checked after each addition.
            For i = 0 To ChkLB_AppendFiles.Items.Count - 1
                ChkLB_AppendFiles.SetItemChecked(i, True)
            Next

        End If

        Finally
            ' Finally also runs after the Exit Sub paths above, so Close can be called on a
            ' connection already closed there; OleDbConnection.Close accepts this without error.
            Co.Close()
        End Try
    End Sub

End Class
