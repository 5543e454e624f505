Imports Microsoft.Win32
Imports System.Data.Odbc

Partial Public Class Frm_ImportIntegratedVouchers
    Inherits Form

    Protected Function GetparentOfVchType(ByVal VchType As String) As String

        Dim ParentNM As String = ""

        Try


            Dim constr As String
            Dim con As System.Data.Odbc.OdbcConnection = Nothing
            ' The DSN must match the process bitness, because 32-bit and 64-bit processes each see
            ' only their own ODBC data sources.
            If IntPtr.Size = 4 Then
                constr = "DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}"
                con = New System.Data.Odbc.OdbcConnection(constr)
            ElseIf IntPtr.Size = 8 Then
                constr = "DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}"
                con = New System.Data.Odbc.OdbcConnection(constr)

            End If
            ' Doubling quotes keeps apostrophes in the name inside the literal, and Nothing
            ' becomes an empty name.
            Dim cmd2 As String = "Select $Parent from VoucherType where $Name = '" & If(VchType, "").Replace("'", "''") & "'"
            Dim cmd3 As OdbcCommand = New OdbcCommand(cmd2)

            con.Open()
            Try
                cmd3.Connection = con
                Using dr As OdbcDataReader = cmd3.ExecuteReader
                    ' If several rows match, the last one's parent is returned. If none match, the result
                    ' stays empty.
                    While dr.Read
                        ParentNM = dr.Item(0).ToString
                    End While
                End Using
            Finally
                con.Close()
            End Try

        Catch ex As Exception


        End Try

        Return ParentNM

    End Function

    ''' <summary>
    ''' Results the validators leave for btn_Ok_Click: "Cancel"/"No" answers to the date-limitation
    ''' check, "True" when mandatory data is blank, "Yes" entries for every check that failed, and
    ''' whether the mandatory-data check also checks that each voucher's Debit equals its Credit.
    ''' </summary>
    Private DateLimitation_Validation As String = Nothing
    Private MandatoryData_Validation As String = Nothing
    Private AddValidationSummaryIfError As New List(Of String)
    Private CallValidateDrCrfunc As Boolean = False

    ''' <summary>True when row 1 of the active sheet holds all the given headings.</summary>
    Private Function ActiveSheetHasHeadings(ByVal ParamArray names() As String) As Boolean
        Try
            Dim heads As Dictionary(Of String, Integer) = SheetHeadings(Globals.ThisAddIn.Application.ActiveSheet.Name)
            For Each n As String In names
                If Not heads.ContainsKey(n) Then Return False
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Function ValidateIfInventoryVouchersSelected() As Boolean
        Return ActiveSheetHasHeadings("Item Name", "Quantity", "UOM", "Rate/ Tax Rate")
    End Function

    Protected Function ValidateIfCostCentreVouchersSelected() As Boolean
        Return ActiveSheetHasHeadings("Cost Category", "Cost Centre")
    End Function

    Protected Function ValidateIfBillWiseVouchersSelected() As Boolean
        Return ActiveSheetHasHeadings("BillType", "Ref. Name", "Bill Debit", "Bill Credit")
    End Function

    ''' <summary>
    ''' Adds a row to ValidationSummaryData: for failures the Remarks hold the sheet that lists them
    ''' and Link is "Yes" (the summary sheet links to it), otherwise Remarks say "Valid".
    ''' </summary>
    Private Sub AddSummaryRow(ByVal Validation As String, ByVal ErrorSheet As String)
        If ValidationSummaryData Is Nothing Then
            ValidationSummaryData = New DataTable
            ValidationSummaryData.Columns.Add("Validation")
            ValidationSummaryData.Columns.Add("Remarks")
            ValidationSummaryData.Columns.Add("Link")
        End If
        If ErrorSheet Is Nothing Then
            ValidationSummaryData.Rows.Add(Validation, "Valid", "No")
        Else
            ValidationSummaryData.Rows.Add(Validation, ErrorSheet, "Yes")
            AddValidationSummaryIfError.Add("Yes")
            VouchersInvalidCount = VouchersInvalidCount + 1
        End If
    End Sub

    ''' <summary>
    ''' Copies the sheet after itself as SheetName_Suffix (red tab) and keeps there only the rows
    ''' whose numbers are listed, so the user sees the offending vouchers. Returns the copy's name.
    ''' </summary>
    Private Function SheetOfRows(ByVal SheetName As String, ByVal Suffix As String, ByVal BadRows As List(Of Integer)) As String
        Globals.ThisAddIn.Application.Worksheets(SheetName).Copy(After:=Globals.ThisAddIn.Application.Worksheets(SheetName))
        Dim newName As String
        Try
            newName = ListOfSheetNames(SheetName & "_" & Suffix)
            Globals.ThisAddIn.Application.ActiveSheet.Name = newName
        Catch ex As Exception
            newName = ListOfSheetNames(Suffix)
            Globals.ThisAddIn.Application.ActiveSheet.Name = newName
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
        Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        For r As Integer = lastRow To 2 Step -1
            If Not BadRows.Contains(r) Then Globals.ThisAddIn.Application.ActiveSheet.Rows(r).Delete()
        Next
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.Worksheets(SheetName).Activate()
        Return newName
    End Function

    ''' <summary>Names ($Name) of a collection of the open company over ODBC; Nothing on failure.</summary>
    Private Function TallyNamesOf(ByVal Collection As String) As HashSet(Of String)
        Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim dsn As String = If(IntPtr.Size = 4, "DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}", "DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        Try
            Using con As New OdbcConnection(dsn)
                con.Open()
                Using cmd As New OdbcCommand("Select $Name from " & Collection, con)
                    Using dr As OdbcDataReader = cmd.ExecuteReader()
                        While dr.Read()
                            names.Add(dr(0).ToString.Trim())
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
        Return names
    End Function

    ''' <summary>
    ''' Checks the values under the heading against the names of the collection; rows whose value
    ''' is missing there are listed on a SheetName_Suffix sheet and reported in the summary.
    ''' </summary>
    Private Sub ValidateColumnAgainstTally(ByVal SheetName As String, ByVal Heading As String, ByVal Collection As String, ByVal Validation As String, ByVal Suffix As String)
        Dim heads As Dictionary(Of String, Integer) = SheetHeadings(SheetName)
        If Not heads.ContainsKey(Heading) Then Exit Sub
        Dim known As HashSet(Of String) = TallyNamesOf(Collection)
        If known Is Nothing Then
            EndPrb()
            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim ws As Object = Globals.ThisAddIn.Application.Worksheets(SheetName)
        Dim bad As New List(Of Integer)
        For r As Integer = 2 To ws.UsedRange.Rows.Count
            Dim v As String = CStr(ws.Cells(r, heads(Heading)).Value & "").Trim()
            If v <> "" AndAlso Not known.Contains(v) Then bad.Add(r)
        Next
        AddSummaryRow(Validation, If(bad.Count = 0, Nothing, SheetOfRows(SheetName, Suffix, bad)))
    End Sub

    ''' <summary>
    ''' Mandatory columns are the ones whose heading font is red (255), as in the masters check.
    ''' Rows with a blank mandatory cell are listed on a "_MMD" sheet; MandatoryData_Validation is
    ''' "True" when any is found. With CallValidateDrCrfunc set, vouchers (rows sharing Trans Id,
    ''' VchType and Date) whose Debit and Credit totals differ are listed on a "_DrCr" sheet.
    ''' </summary>
    Protected Sub ValidateInputDataMandatoryFieldVouchers(ByVal SheetName As String)
        MandatoryData_Validation = "False"
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim ws As Object = Globals.ThisAddIn.Application.Worksheets(SheetName)
            Dim lastCol As Integer = ws.UsedRange.Columns.Count
            Dim lastRow As Integer = ws.UsedRange.Rows.Count
            Dim mandCols As New List(Of Integer)
            For c As Integer = 1 To lastCol
                If CStr(ws.Cells(1, c).Value & "") <> "" AndAlso Val(ws.Cells(1, c).Font.Color) = 255 Then mandCols.Add(c)
            Next
            Dim bad As New List(Of Integer)
            For r As Integer = 2 To lastRow
                For Each c As Integer In mandCols
                    If CStr(ws.Cells(r, c).Value & "").Trim() = "" Then bad.Add(r) : Exit For
                Next
            Next
            If bad.Count > 0 Then MandatoryData_Validation = "True"
            AddSummaryRow("Mandatory Data", If(bad.Count = 0, Nothing, SheetOfRows(SheetName, "MMD", bad)))

            If CallValidateDrCrfunc = True Then
                Dim heads As Dictionary(Of String, Integer) = SheetHeadings(SheetName)
                Dim totals As New Dictionary(Of String, Decimal)
                Dim rowsOf As New Dictionary(Of String, List(Of Integer))
                For r As Integer = 2 To lastRow
                    Dim key As String = CellOf(ws, heads, r, "Trans Id") & "|" & CellOf(ws, heads, r, "VchType") & "|" & CellOf(ws, heads, r, "Date")
                    If Not totals.ContainsKey(key) Then totals(key) = 0 : rowsOf(key) = New List(Of Integer)
                    totals(key) += Amt(CellOf(ws, heads, r, "Debit")) - Amt(CellOf(ws, heads, r, "Credit"))
                    rowsOf(key).Add(r)
                Next
                Dim unbalanced As New List(Of Integer)
                For Each key As String In totals.Keys
                    If totals(key) <> 0 Then unbalanced.AddRange(rowsOf(key))
                Next
                AddSummaryRow("Debit/Credit", If(unbalanced.Count = 0, Nothing, SheetOfRows(SheetName, "DrCr", unbalanced)))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the mandatory-data check, then checks items, units and godowns of the inventory rows
    ''' against the open company.
    ''' </summary>
    Protected Sub ValidateInventoryVouchersNew(ByVal SheetName As String)
        WINCER_PF.processThread.Show("Validating inventory vouchers...Please wait")
        ValidateInputDataMandatoryFieldVouchers(SheetName)
        If MandatoryData_Validation = "True" Then Exit Sub
        ValidateColumnAgainstTally(SheetName, "Item Name", "StockItem", "Stock Items", "ItemNA")
        ValidateColumnAgainstTally(SheetName, "UOM", "Unit", "Units", "UnitNA")
        ValidateColumnAgainstTally(SheetName, "Godown", "ListofGodowns", "Godowns", "GodownNA")
        ValidateColumnAgainstTally(SheetName, "Ledger(For Stock Item)", "Ledger", "Stock Item Ledgers", "StkLedNA")
    End Sub

    ''' <summary>Checks the cost categories and cost centres of the rows against the open company.</summary>
    Protected Sub ValidateCostCentreVouchersNew(ByVal SheetName As String)
        WINCER_PF.processThread.Show("Validating cost centres...Please wait")
        ValidateColumnAgainstTally(SheetName, "Cost Category", "CostCategory", "Cost Categories", "CCatNA")
        ValidateColumnAgainstTally(SheetName, "Cost Centre", "CostCentreBreakup", "Cost Centres", "CCNA")
    End Sub

End Class
