' Reads a JSON file and collects, through FindTables, every outermost non-empty array whose items
' are all objects. Btn_OK_Click writes the root object's own scalar values to a Header sheet, then
' passes each collected array to WriteSheet. WriteSheet flattens each record into columns named by
' relative value path. The sheets counter decides whether the form closes or shows "No Records".
Imports Newtonsoft.Json.Linq

''' <summary>
''' Converts a GST return JSON file to Excel: every array of records in the file becomes a sheet
''' with one row per record and one column per value path inside the record.
''' </summary>
Public Class Frm_JSON_Format

    Private Sub Btn_Browse_Click(sender As Object, e As EventArgs) Handles Btn_Browse.Click
        Using dlg As New OpenFileDialog With {.Filter = "JSON Files (*.json)|*.json|All Files (*.*)|*.*"}
            If dlg.ShowDialog() = DialogResult.OK Then Txt_FilePath.Text = dlg.FileName
        End Using
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Both an empty path and a file that no longer exists stop the run here.
        If Txt_FilePath.Text = "" OrElse Not IO.File.Exists(Txt_FilePath.Text) Then
            MessageBox.Show("Please select the JSON file.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim root As JToken
        Try
            ' The whole file is read into memory. A parse error is shown with its message, and
            ' nothing is written.
            root = JToken.Parse(IO.File.ReadAllText(Txt_FilePath.Text))
        Catch ex As Exception
            MessageBox.Show("Not a valid JSON file: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim sheets As Integer = 0
        Try
            ' The outermost arrays of objects are the record lists (b2b, hsn, ...); the file's own
            ' top-level values go to a sheet of their own.
            Dim tables As New List(Of JArray)
            FindTables(root, tables)
            If root.Type = JTokenType.Object Then
                ' The header is a one-record array of the root's direct scalar properties only.
                ' Nested objects and arrays are left to the table sheets.
                Dim header As New JArray(New JObject(CType(root, JObject).Properties().Where(Function(p) TypeOf p.Value Is JValue)))
                If CType(header(0), JObject).Count > 0 Then WriteSheet("Header", header) : sheets += 1
            End If
            For Each tbl As JArray In tables
                ' The sheet takes the name of the property that holds the array. An array at the
                ' root, or one nested directly in another array, gets "Data".
                Dim name As String = If(tbl.Parent IsNot Nothing AndAlso tbl.Parent.Type = JTokenType.Property, CType(tbl.Parent, JProperty).Name, "Data")
                WriteSheet(name, tbl)
                sheets += 1
            Next
        Catch ex As Exception
            ' If an error stops the loop, any sheets already written stay, and the count still
            ' decides the message.
            MessageBox.Show("JSON to Excel: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        If sheets = 0 Then
            MessageBox.Show("No Records found in the file.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FindTables(token As JToken, tables As List(Of JArray))
        ' The recursion stops at a table. Arrays nested inside its records therefore become
        ' columns rather than sheets. Empty arrays and scalars yield nothing.
        If token.Type = JTokenType.Array AndAlso token.Children().Any() AndAlso token.Children().All(Function(t) t.Type = JTokenType.Object) Then
            tables.Add(CType(token, JArray))
            Exit Sub
        End If
        For Each child As JToken In token.Children()
            FindTables(child, tables)
        Next
    End Sub

    Private Sub WriteSheet(name As String, records As JArray)
        Dim rows As New List(Of Dictionary(Of String, Object))
        Dim columns As New List(Of String)
        For Each rec As JToken In records
            Dim row As New Dictionary(Of String, Object)
            For Each leaf As JValue In CType(rec, JContainer).Descendants().OfType(Of JValue)()
                ' The path is made relative to the record. For example, the leaf
                ' "b2b[0].inv[1].val" in record "b2b[0]" becomes the column "inv[1].val".
                Dim path As String = leaf.Path.Substring(rec.Path.Length).TrimStart("."c)
                ' Columns keep their first-seen order across all records, and a record that lacks
                ' a path leaves that cell empty.
                If Not columns.Contains(path) Then columns.Add(path)
                row(path) = leaf.Value
            Next
            rows.Add(row)
        Next
        ' Row 0 holds the headers, and rows 1 to rows.Count hold the records. Three records with
        ' four paths give a 4-by-4 block.
        Dim data(rows.Count, columns.Count - 1) As Object
        For c As Integer = 0 To columns.Count - 1
            data(0, c) = columns(c)
            For r As Integer = 0 To rows.Count - 1
                If rows(r).ContainsKey(columns(c)) Then data(r + 1, c) = rows(r)(columns(c))
            Next
        Next
        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
        Try
            ' If the name is rejected, the sheet keeps Excel's default name.
            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(name)
        Catch ex As Exception
        End Try
        Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
        ' The whole block goes in with one assignment. The target range must match the array size,
        ' for example A1:D4 for three records and four columns.
        ws.Range(ws.Cells(1, 1), ws.Cells(rows.Count + 1, columns.Count)).Value = data
        ws.Rows(1).Font.Bold = True
        ws.Columns.AutoFit()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
