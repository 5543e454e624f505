' Validates GSTINs against a regular expression, using GSTINStatus from Frm_PANValidation, either
' for one typed value or for every data row of the active sheet. Single mode ends with a message
' box. The sheet modes first check the chosen column; Details mode also narrows the pattern by
' state code and dealer type before rows 2 onward are read. Kept rows are gathered in memory, the
' shared activity-log fields are set, and the rows go to a new sheet whose header follows the same
' field order as each result row. Excel screen updating and alerts stay off for the sheet run and
' are restored in Finally.
Imports System.Text.RegularExpressions

Partial Public Class Frm_ValidateGSTIN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks GSTINs by their format and check digit, with no call to any online service: Single
    ''' answers for the typed GSTIN in a message; Multiple and Detailed write the rows of the
    ''' active sheet with a Status column ("Valid", "Invalid" or "Invalid Check Digit") to a new
    ''' sheet. Detailed also keeps only the chosen dealer types and state, shows the state code
    ''' when asked, and keeps valid rows, invalid rows or both.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' 13th character: the entity number; 14th: Z for a normal registration, D for a tax
        ' deductor, C for a tax collector, and other letters for the other registrations.
        Dim Pattern As String = "^[0-9]{2}[0-9A-Z]{10}[0-9A-Z][0-9A-Z][0-9A-Z]$"
        ' Single mode keeps the default pattern, which allows any two-digit state code and any
        ' 14th character.
        If Rb_Single.Checked = True Then
            Dim Value As String = Txt_GSTINValue.Text.Trim.ToUpper
            If Value = "" Then
                MessageBox.Show("Please enter the GSTIN.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim Status As String = Frm_PANValidation.GSTINStatus(Value, Pattern)
            ' Only the exact status "Valid" is reworded; any other status string is shown
            ' unchanged after the value.
            MessageBox.Show(Value & " : " & If(Status = "Valid", "Valid GSTIN", Status), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Multiple mode reads the column from Cbo_SelectColumn; Details mode reads it from
        ' Cbo_GSTINField.
        Dim ColCombo As ComboBox = If(Rb_Multiple.Checked, Cbo_SelectColumn, Cbo_GSTINField)
        ' Index 0 is treated as no choice, as is -1 when nothing is selected.
        If ColCombo.SelectedIndex <= 0 Then
            MessageBox.Show("Please select the column name.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim ShowNames As New List(Of String)
        If Rb_Details.Checked = True Then
            For Each Fld As Object In Lst_SelInputFld.CheckedItems
                ShowNames.Add(Fld.ToString)
            Next
            If ShowNames.Count = 0 Then
                MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The chosen dealer types decide the 14th character; any type other than these three
            ' leaves it open.
            Dim Kinds As String = ""
            ' Normal and Input Service Distributor both map to Z, which Or adds only once.
            ' Example: Normal with Tax Collector gives "ZC", so the 14th character must be Z or C.
            If Chk_Normal.Checked Or Chk_InputServiceDistributor.Checked Then Kinds &= "Z"
            If Chk_TaxDeductor.Checked Then Kinds &= "D"
            If Chk_TaxCollector.Checked Then Kinds &= "C"
            ' Any of these five replaces the letters already gathered, so the class becomes
            ' [0-9A-Z].
            If Chk_NonResidentForeigntaxpayers.Checked Or Chk_UnBodies.Checked Or Chk_OtherNotofiedPersons.Checked Or Chk_TaxReturnPreparer.Checked Or Chk_TemporaryID.Checked Then Kinds = "0-9A-Z"
            If Kinds = "" Then
                MessageBox.Show("Please select at least one dealer type.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim State As String = "[0-9]{2}"
            ' Only the text after the last "-" is kept. Example: "KA - 29" gives "29", so only
            ' GSTINs starting with 29 can pass.
            If Rb_Select_StateCode.Checked = True AndAlso Cbo_StateCode.SelectedIndex > 0 Then State = Cbo_StateCode.SelectedItem.ToString.Split("-"c).Last.Trim
            ' Example: state 29 with only Normal ticked gives ^29[0-9A-Z]{10}[0-9A-Z][Z][0-9A-Z]$.
            Pattern = "^" & State & "[0-9A-Z]{10}[0-9A-Z][" & Kinds & "][0-9A-Z]$"
        Else
            ' Multiple mode writes every field of gCFOrderFields, in that list's order.
            For Each Fld As Object In gCFOrderFields
                ShowNames.Add(Fld.ToString)
            Next
        End If

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Done turns True only at the end of the Try, so an error leaves the form open after its
        ' message.
        Dim Done As Boolean = False
        Try
            STartProgressBar()
            Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
            Org_ShtName = CStr(Sht.Name)
            Dim RowCount As Integer = Sht.UsedRange.Rows.Count
            ' The column number is the field's position in gCFOrderFields plus 1, so the sheet's
            ' columns must follow that list's order.
            Dim GstCol As Integer = gCFOrderFields.IndexOf(ColCombo.SelectedItem.ToString) + 1
            Dim ShowState As Boolean = Rb_Details.Checked And Chk_ShowStateCode.Checked
            Dim Results As New List(Of Object())
            ' Row 1 is taken as the header; data runs from row 2 to the used-range row count.
            For r As Integer = 2 To RowCount
                ' Appending "" turns an empty cell into an empty string before Trim and ToUpper.
                Dim Value As String = CStr(Sht.Cells(r, GstCol).Value & "").Trim.ToUpper
                Dim Status As String = Frm_PANValidation.GSTINStatus(Value, Pattern)
                ' Rb_Valid keeps only Valid rows, and Rb_Invalid keeps both invalid statuses;
                ' outside Details mode every row is kept.
                If Rb_Details.Checked And Rb_Valid.Checked And Status <> "Valid" Then Continue For
                If Rb_Details.Checked And Rb_Invalid.Checked And Status = "Valid" Then Continue For
                Dim Line As New List(Of Object)
                For Each Fld As String In ShowNames
                    Line.Add(Sht.Cells(r, gCFOrderFields.IndexOf(Fld) + 1).Value)
                Next
                ' Values go in the order of the header written later: chosen fields, then State,
                ' then Status.
                If ShowState Then Line.Add(If(Value.Length >= 2, StateOfCode(Value.Substring(0, 2)), ""))
                Line.Add(Status)
                Results.Add(Line.ToArray)
            Next

            GFName = "Validate GSTIN"
            ALgReActualFuncName = "Validate GSTIN"
            ALgReFirstFld = ColCombo.SelectedItem.ToString
            ALgReSecFld = If(Rb_Multiple.Checked, "Multiple", "Detailed")
            ' A failure reading the workbook's name or path leaves the earlier log values in
            ' place.
            Try
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                ActivityLogWrkShtName = Org_ShtName
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try
            TCAAT_AddTo_Table(1)

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Validate_GSTIN")
            Catch ex As Exception
            End Try
            Dim Out As Object = Globals.ThisAddIn.Application.ActiveSheet
            Created_ShtName = CStr(Out.Name)
            If ShowState Then ShowNames.Add("State")
            ShowNames.Add("Status")
            For c As Integer = 0 To ShowNames.Count - 1
                Out.Cells(1, c + 1).Value = ShowNames(c)
            Next
            ' Example: with no kept row, row 1 holds headers and A2 says "No Records Found";
            ' otherwise result r goes to sheet row r + 2.
            If Results.Count = 0 Then Out.Cells(2, 1).Value = "No Records Found"
            For r As Integer = 0 To Results.Count - 1
                For c As Integer = 0 To Results(r).Length - 1
                    Out.Cells(r + 2, c + 1).Value = Results(r)(c)
                Next
            Next
            Out.Cells(1, 1).EntireRow.Font.Bold = True
            Out.Columns.AutoFit()
            Try
                ' Selecting row 2 before FreezePanes freezes only row 1; a failure here is ignored
                ' and the sheet is kept.
                Out.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Out.Range("A1").Select()
            Catch ex As Exception
            End Try
            Done = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        If Done Then Me.Close()
    End Sub

    ''' <summary>The state code list's entry ("KA - 29") for the GSTIN's first two digits.</summary>
    Private Function StateOfCode(Code As String) As String
        For Each Item As Object In Cbo_StateCode.Items
            ' The first entry ending in "- " and the code is returned. Example: "29" finds "KA -
            ' 29"; with no match the State cell stays empty.
            If Item.ToString.EndsWith("- " & Code) Then Return Item.ToString
        Next
        Return ""
    End Function
End Class
