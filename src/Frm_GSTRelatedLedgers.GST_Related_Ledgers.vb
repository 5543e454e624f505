' Builds one report sheet in the open workbook for each ticked Yes, No or All box of eight ledger
' settings. Btn_Ok_Click turns each ticked box into a filter condition and a sheet name and passes
' them to GST_Related_Ledgers. That function queries the ledger table over ODBC into a new sheet,
' rewrites the headers, merges the address lines, formats the balances, then calls
' DeleteColumnsBAsedOnSelectedFields to drop unchosen columns. Screen updating and alerts stay off
' for the whole run and are restored in the Finally block, which also closes the progress window.
Imports Microsoft.Office.Interop

Partial Public Class Frm_GSTRelatedLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One sheet per ticked box: for each setting, Yes lists the ledgers that have it filled in,
    ''' No those that have not, and All every ledger, with the columns chosen in "Select Fields to
    ''' Display". The settings are the group boxes of the form, in the order they are laid out.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Each row holds the checkbox code, the field tested in the query and the sheet-name part.
        ' GetUpperBound(0) is 7, so the loop covers all eight rows.
        Dim Settings As String(,) = {{"PG", "$_PrimaryGroup", "PrimaryGroup"}, {"GT", "$GSTType", "GSTType"},
                                     {"PGSTIN", "$PartyGSTIN", "PartyGSTIN"}, {"S", "$LedStateName", "State"},
                                     {"GDH", "$GSTDutyHead", "GSTDutyHead"}, {"BT", "$CountryName", "Country"},
                                     {"TOS", "$GSTTypeofSupply", "TypeOfSupply"}, {"NOS", "$GSTNatureofSupply", "NatureOfSupply"}}
        ' Counts sheets made, including sheets that end up showing "No Records Found". It decides
        ' between the prompt at the end of the loop and closing the form.
        Dim SheetsMade As Integer = 0
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            For i As Integer = 0 To Settings.GetUpperBound(0)
                For Each Choice As String In {"Yes", "No", "All"}
                    ' For row 0 and "Yes" this finds "Chk_PG_Yes" anywhere in the control tree. If
                    ' no box has that name, indexing (0) throws, and the outer Catch shows the
                    ' message.
                    Dim Box As CheckBox = CType(Me.Controls.Find("Chk_" & Settings(i, 0) & "_" & Choice, True)(0), CheckBox)
                    If Box.Checked = False Then Continue For
                    Dim Condition As String = Nothing
                    If Choice = "Yes" Then
                        ' For row 0 this gives "$_PrimaryGroup Not NULL". "All" leaves Condition
                        ' as Nothing, so the query has no where clause.
                        Condition = Settings(i, 1) & " Not NULL"
                    ElseIf Choice = "No" Then
                        Condition = Settings(i, 1) & " = ''"
                    End If
                    ' A False return means the connection failed. Exit Sub skips the Close at the
                    ' end, so the form stays open even if earlier sheets were made, but Finally
                    ' still runs.
                    If GST_Related_Ledgers(Condition, "GST_" & Settings(i, 2) & "_" & Choice) = False Then Exit Sub
                    SheetsMade += 1
                Next
            Next
            ' Screen updating is turned back on before the prompt so the workbook redraws behind
            ' it.
            If SheetsMade = 0 Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Please select at least one option.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' A failure while building the index sheet is ignored, and the run still counts as
            ' done.
            If Chk_IndexSheet.Checked = True Then
                Try
                    IndexSheet()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs on every path, including both Exit Sub exits.
            WINCER_PF.processThread.Close()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        If SheetsMade > 0 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the ledgers meeting Condition (all ledgers when Nothing) from the accounting
    ''' system's ODBC source onto a new sheet, as Frm_MasterInfo's GST Related Ledgers does: the
    ''' five address lines joined into one Address column, balances in Comma style, and only the
    ''' columns chosen to display. Returns False when the accounting system cannot be reached.
    ''' </summary>
    Private Function GST_Related_Ledgers(Condition As String, SheetName As String) As Boolean
        ' Twenty aliased fields, in the same order as Headers below, so the query columns land as
        ' A to T.
        Dim FieldDetails As String = "$Name as [Ledger Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_Address1 as [Address1], $_Address2 as [Address2], $_Address3 as [Address3], $_Address4 as [Address4], $_Address5 as [Address5], $LedStateName as [State], $CountryName as [Country], $GSTApplicable as [GST Applicable], $GSTRegistrationType as [GST Registration Type], $GSTType as [GST Type], $PartyGSTIN as [Party GSTIN], $GSTDutyHead as [GST Duty Head], $GSTTypeofSupply as [GST Type of Supply], $GSTNatureofSupply as [GST Nature of Supply], $GSTAppropriateTo as [GST Appropriate To],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance] "
        Dim conXL As Object = Nothing
        Dim recXL As Object = Nothing
        WINCER_PF.processThread.Show("Loading GST Related Ledgers Results...Please Wait")
        Try
            conXL = CreateObject("ADODB.Connection")
            ' A 4-byte IntPtr means a 32-bit process, so the 32-bit DSN is used. ODBC DSNs are
            ' registered separately for each bitness.
            If IntPtr.Size = 4 Then
                conXL.Open("DSN=TallyODBC_9000;")
            Else
                conXL.Open("DSN=TallyODBC64_9000;")
            End If
            recXL = CreateObject("ADODB.Recordset")
            ' 3 is ADO's client-side cursor. The 1, 3 passed to Open are a keyset cursor and
            ' optimistic locking.
            recXL.CursorLocation = 3
            ' The condition is one of the fixed field tests built by Btn_Ok_Click, never user text.
            recXL.Open("Select " & FieldDetails & " from Ledger" & If(Condition = Nothing, "", " where " & Condition), conXL, 1, 3)
        Catch ex As Exception
            HttpReplace()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Btn_Ok_Click reads this False as the signal to stop creating sheets.
            Return False
        End Try
        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        GFName = "GST Related Ledgers"
        Try
            GetCompanyName()
        Catch ex As Exception
        End Try
        ALgReActualFuncName = "GST Related Ledgers"
        ALgReFirstFld = gReFirstFld
        ' For an "All" sheet this is Nothing.
        ALgReSecFld = Condition
        Try
            ' Read before the new sheet is added, so these name the sheet that was active before
            ' the report sheet.
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        Catch ex As Exception
        End Try
        TCAAT_AddTo_Table(1)

        ' The added sheet becomes the active sheet, and every ActiveSheet below refers to it.
        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
        Try
            ' If renaming fails, the sheet keeps Excel's default name.
            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(SheetName)
        Catch ex As Exception
        End Try
        Try
            Delimiters()
        Catch ex As Exception
        End Try
        Dim QueryTab As Excel.QueryTable = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(recXL, Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
        ' Refresh pulls the recordset rows into the sheet, after which the connection is no longer
        ' needed.
        QueryTab.Refresh()
        conXL.Close()
        conXL = Nothing

        Dim Headers As String() = {"Ledger Name", "Parent", "Primary Group", "Address1", "Address2", "Address3", "Address4", "Address5", "State", "Country", "GST Applicable", "GST Registration Type", "GST Type", "Party GSTIN", "GST Duty Head", "GST Type of Supply", "GST Nature of Supply", "GST Appropriate To", "Opening Balance", "Closing Balance"}
        For iCol As Integer = 0 To Headers.Length - 1
            ' Row 1 is overwritten with the alias names, so later steps can rely on fixed header
            ' text and column positions.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iCol + 1).Value = Headers(iCol)
        Next
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
        ' With row 2 selected, freezing keeps the header row visible while scrolling.
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True

        Dim lRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        ' With zero rows returned, UsedRange holds only the header, so lRow is 1 and the sheet is
        ' replaced by the notice.
        If lRow < 2 OrElse Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing Then
            Globals.ThisAddIn.Application.ActiveSheet.Cells.ClearContents()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Return True
        End If
        Try
            ' Address1 to Address5 (D:H) become one Address column, joined with commas and
            ' without the commas of empty lines.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Insert(Shift:=Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Value = "Address"
            For r As Integer = 2 To lRow
                Dim Parts As New List(Of String)
                For c As Integer = 4 To 8
                    ' Adding "" turns an empty cell into a string. Lines "A", "" and "C" give
                    ' "A,C".
                    Dim Line As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value & "").Trim
                    If Line <> "" Then Parts.Add(Line)
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 9).Value = String.Join(",", Parts)
            Next
            ' Twenty columns minus five plus one leaves sixteen, A to P, with Address at D.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:H").Delete(Shift:=Excel.XlDirection.xlToLeft)
        Catch ex As Exception
        End Try
        Try
            ' Opening and Closing Balance are the last two columns once the address is merged.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").Style = "Comma"
        Catch ex As Exception
        End Try
        ' Runs after the merge, so the single "Address" header exists for it to match.
        DeleteColumnsBAsedOnSelectedFields()
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Selecting A1 lets AutoFilter cover the whole contiguous block of results.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
        Try
            ' Failures in either call are ignored, and the sheet is still returned as made.
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Return True
    End Function

End Class
