' Fills the combo boxes of the day-book filter form: one group list comes from an ODBC ledger
' query, and the field, operator and value lists for eight filter rows are fixed text. LoadParent
' cannot read the ADO recordset straight into the combo box. It routes the data through a
' temporary worksheet query table, the clipboard and a string split, then deletes the sheet. The
' other methods fill or empty matching controls 1 to 8 in step, and the Clear methods exist so
' callers can reset lists before refilling them, because every loader appends.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

#Region "Groups"
    ''' <summary>
    ''' Rebuilds Cbo_Group from the Parent column of the ledger list and leaves the placeholder at
    ''' index 0 selected. Excel screen updating and alerts are switched off here, and every exit
    ''' path turns them back on, including the two early connection-failure returns and both catch
    ''' blocks.
    ''' </summary>
    Private Sub LoadParent()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Clearing first keeps repeated calls from stacking duplicate group names, and the
        ' placeholder is added before any data so it always sits at index 0.
        Cbo_Group.Items.Clear()
        Cbo_Group.Items.Add("--Please Select Group Name--")
        Try
            Dim mquery1 As String = Nothing
            Dim mquery2 As String = Nothing

            mquery1 = "$Parent as [Parent]"
            mquery2 = "ListofAllLedgers"
            STartProgressBar()
            Dim Qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim cnnstr As Object = Nothing
            Dim rs As Object = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name chosen matches the bitness of the ODBC driver the host Excel process can
                ' load.
                If IntPtr.Size = 4 Then
                    'To run the code using 32bit (x86-32) driver
                    cnnstr = CreateObject("ADODB.Connection")
                    cnnstr.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    'To run the code using 64bit (x86-64) driver
                    cnnstr = CreateObject("ADODB.Connection")
                    cnnstr.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Dim I As Integer = 1

            Try
                ' CursorLocation 3 is ADO's client-side cursor, and Open's 1 and 3 are keyset
                ' cursor and optimistic locking, so the whole result is fetched locally before the
                ' query table reads it.
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                ' The SQL is built by concatenation, giving "Select $Parent as [Parent] from
                ' ListofAllLedgers".
                rs.Open("Select " & mquery1 & " from  " & mquery2, cnnstr, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            ' Sheets.Add makes the new sheet active, and the following lines reach it through
            ' ActiveSheet, so nothing may activate another sheet in between.
            Call Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet called Parents already exists; the error is swallowed
                ' and loading goes on with the default sheet name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Parents"
            Catch ex As Exception
            End Try
            ' The recordset is bound as the query table's source with its output starting at A1,
            ' so the header lands in row 1 and data from row 2 down.
            Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh is what actually writes the rows into the sheet; the connection is closed
            ' only after it, because the query table still needs the open recordset until then.
            Qt.Refresh()
            cnnstr.Close()
            cnnstr = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects the contiguous header cells from A1 rightwards and strips every "$" from
                ' them, so a header such as "$Parent" becomes "Parent".
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                mquery1 = "$Parent as [Parent]"
                ' The header is then overwritten with the plain column name, so A1 reads Parent
                ' whatever the driver returned.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").select
                ' From A2, End(xlDown) extends the selection to the last cell before the first
                ' blank, so only the unbroken run of data rows is copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' Copying places the cells on the Windows clipboard as text with one value per
                ' line, which is then read back as a single string.
                Dim ClipBoardvalue As String = Clipboard.GetText()
                Try
                    ' Removing quotes drops the marks Excel adds around cells containing line
                    ' breaks or quotes, and Trim removes the trailing newline. For example
                    ' "Capital" & vbCrLf & "Sundry Debtors" & vbCrLf becomes two lines rather than
                    ' two plus an empty one.
                    ClipBoardvalue = ClipBoardvalue.Replace("""", "").Trim()
                Catch ex As Exception
                End Try
                ' Splitting on Environment.NewLine (CR LF on Windows) yields one combo item per
                ' copied cell, in sheet order, after the placeholder.
                Dim lines As String() = ClipBoardvalue.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                For Each Item As String In lines
                    Cbo_Group.Items.Add(Item)
                Next

                Globals.ThisAddIn.Application.Sheets("Parents").select
                ' DisplayAlerts is False at this point, so deleting the selected sheet does not
                ' stop for Excel's confirmation prompt.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                EndProgressBar()
                ' Index 0 is the placeholder added before loading, so the user starts from
                ' "--Please Select Group Name--" rather than a real group.
                Cbo_Group.SelectedIndex = 0
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
#End Region


#Region "Field Load"
    ''' <summary>
    ''' Gives each of the eight field combo boxes the same four field names in the same order, so a
    ''' given index names the same field in every row. Items are appended, so calling this twice
    ''' without ClearField doubles each list.
    ''' </summary>
    Private Sub Field()
        CboField1.Items.Add("VoucherTypeName")
        CboField1.Items.Add("PartyName")
        CboField1.Items.Add("Narration")
        CboField1.Items.Add("Amount")

        CboField2.Items.Add("VoucherTypeName")
        CboField2.Items.Add("PartyName")
        CboField2.Items.Add("Narration")
        CboField2.Items.Add("Amount")

        CboField3.Items.Add("VoucherTypeName")
        CboField3.Items.Add("PartyName")
        CboField3.Items.Add("Narration")
        CboField3.Items.Add("Amount")

        CboField4.Items.Add("VoucherTypeName")
        CboField4.Items.Add("PartyName")
        CboField4.Items.Add("Narration")
        CboField4.Items.Add("Amount")

        CboField5.Items.Add("VoucherTypeName")
        CboField5.Items.Add("PartyName")
        CboField5.Items.Add("Narration")
        CboField5.Items.Add("Amount")

        CboField6.Items.Add("VoucherTypeName")
        CboField6.Items.Add("PartyName")
        CboField6.Items.Add("Narration")
        CboField6.Items.Add("Amount")

        CboField7.Items.Add("VoucherTypeName")
        CboField7.Items.Add("PartyName")
        CboField7.Items.Add("Narration")
        CboField7.Items.Add("Amount")

        CboField8.Items.Add("VoucherTypeName")
        CboField8.Items.Add("PartyName")
        CboField8.Items.Add("Narration")
        CboField8.Items.Add("Amount")
    End Sub
#End Region

#Region "Load Filter"
    ''' <summary>
    ''' Adds the eight text operators to each filter combo box. Index 1 here is "Containing", while
    ''' after Amount it is "Not Equals", so code that reads the chosen operator has to compare its
    ''' text, not its position.
    ''' </summary>
    Private Sub Filter()
        CboFilter1.Items.Add("Equals")
        CboFilter1.Items.Add("Containing")
        CboFilter1.Items.Add("Starting With")
        CboFilter1.Items.Add("Ending With")
        CboFilter1.Items.Add("Not Equals")
        CboFilter1.Items.Add("Not Containing")
        CboFilter1.Items.Add("Not Starting With")
        CboFilter1.Items.Add("Not Ending With")


        CboFilter2.Items.Add("Equals")
        CboFilter2.Items.Add("Containing")
        CboFilter2.Items.Add("Starting With")
        CboFilter2.Items.Add("Ending With")
        CboFilter2.Items.Add("Not Equals")
        CboFilter2.Items.Add("Not Containing")
        CboFilter2.Items.Add("Not Starting With")
        CboFilter2.Items.Add("Not Ending With")

        CboFilter3.Items.Add("Equals")
        CboFilter3.Items.Add("Containing")
        CboFilter3.Items.Add("Starting With")
        CboFilter3.Items.Add("Ending With")
        CboFilter3.Items.Add("Not Equals")
        CboFilter3.Items.Add("Not Containing")
        CboFilter3.Items.Add("Not Starting With")
        CboFilter3.Items.Add("Not Ending With")

        CboFilter4.Items.Add("Equals")
        CboFilter4.Items.Add("Containing")
        CboFilter4.Items.Add("Starting With")
        CboFilter4.Items.Add("Ending With")
        CboFilter4.Items.Add("Not Equals")
        CboFilter4.Items.Add("Not Containing")
        CboFilter4.Items.Add("Not Starting With")
        CboFilter4.Items.Add("Not Ending With")

        CboFilter5.Items.Add("Equals")
        CboFilter5.Items.Add("Containing")
        CboFilter5.Items.Add("Starting With")
        CboFilter5.Items.Add("Ending With")
        CboFilter5.Items.Add("Not Equals")
        CboFilter5.Items.Add("Not Containing")
        CboFilter5.Items.Add("Not Starting With")
        CboFilter5.Items.Add("Not Ending With")

        CboFilter6.Items.Add("Equals")
        CboFilter6.Items.Add("Containing")
        CboFilter6.Items.Add("Starting With")
        CboFilter6.Items.Add("Ending With")
        CboFilter6.Items.Add("Not Equals")
        CboFilter6.Items.Add("Not Containing")
        CboFilter6.Items.Add("Not Starting With")
        CboFilter6.Items.Add("Not Ending With")

        CboFilter7.Items.Add("Equals")
        CboFilter7.Items.Add("Containing")
        CboFilter7.Items.Add("Starting With")
        CboFilter7.Items.Add("Ending With")
        CboFilter7.Items.Add("Not Equals")
        CboFilter7.Items.Add("Not Containing")
        CboFilter7.Items.Add("Not Starting With")
        CboFilter7.Items.Add("Not Ending With")

        CboFilter8.Items.Add("Equals")
        CboFilter8.Items.Add("Containing")
        CboFilter8.Items.Add("Starting With")
        CboFilter8.Items.Add("Ending With")
        CboFilter8.Items.Add("Not Equals")
        CboFilter8.Items.Add("Not Containing")
        CboFilter8.Items.Add("Not Starting With")
        CboFilter8.Items.Add("Not Ending With")

    End Sub
#End Region

#Region "Load Value"

    ''' <summary>
    ''' Refills the value lists from the current field and filter choices of all eight rows. Each of
    ''' the sixteen checks calls SelectedItem.ToString, so every field and filter combo box must
    ''' have a selection, or a NullReferenceException is raised.
    ''' </summary>
    Private Sub Value()
        ' In the field checks ClearValue runs before each row's loader and empties all eight value
        ' lists, so values added for an earlier matching row are wiped when a later row also
        ' matches.
        If CboField1.SelectedItem.ToString() = "LedgerName" Then
            ClearValue()
            LoadLedgerName1()
        End If
        If CboField2.SelectedItem.ToString() = "LedgerName" Then
            ClearValue()
            LoadLedgerName2()
        End If
        If CboField3.SelectedItem.ToString() = "LedgerName" Then
            ClearValue()
            LoadLedgerName3()
        End If
        If CboField4.SelectedItem.ToString() = "LedgerName" Then
            ClearValue()
            LoadLedgerName4()
        End If
        If CboField5.SelectedItem.ToString() = "LedgerName" Then
            ClearValue()
            LoadLedgerName5()
        End If
        If CboField6.SelectedItem.ToString() = "LedgerName" Then
            ClearValue()
            LoadLedgerName6()
        End If
        If CboField7.SelectedItem.ToString() = "LedgerName" Then
            ClearValue()
            LoadLedgerName7()
        End If
        If CboField8.SelectedItem.ToString() = "LedgerName" Then
            ClearValue()
            LoadLedgerName8()
        End If

        ' LoadVchType fills every value combo box and not just the matching row's, so one matching
        ' filter row gives all eight rows the voucher-type list.
        If CboFilter1.SelectedItem.ToString() = "VoucherType" Then
            ClearValue()
            LoadVchType()
        End If
        If CboFilter2.SelectedItem.ToString() = "VoucherType" Then
            ClearValue()
            LoadVchType()
        End If
        If CboFilter3.SelectedItem.ToString() = "VoucherType" Then
            ClearValue()
            LoadVchType()
        End If
        If CboFilter4.SelectedItem.ToString() = "VoucherType" Then
            ClearValue()
            LoadVchType()
        End If
        If CboFilter5.SelectedItem.ToString() = "VoucherType" Then
            LoadVchType()
        End If
        If CboFilter6.SelectedItem.ToString() = "VoucherType" Then
            ClearValue()
            LoadVchType()
        End If
        If CboFilter7.SelectedItem.ToString() = "VoucherType" Then
            ClearValue()
            LoadVchType()
        End If
        If CboFilter8.SelectedItem.ToString() = "VoucherType" Then
            ClearValue()
            LoadVchType()
        End If
    End Sub
#End Region

#Region "LoadVchType"
    ''' <summary>
    ''' Appends the same nine voucher-type choices to all eight value combo boxes, with "All" at
    ''' index 0 in each. Nothing is cleared here, so without ClearValue a second call leaves
    ''' eighteen entries per list.
    ''' </summary>
    Private Sub LoadVchType()
        CboValue1.Items.Add("All")
        CboValue1.Items.Add("Journal")
        CboValue1.Items.Add("Receipt")
        CboValue1.Items.Add("Payment")
        CboValue1.Items.Add("Contra")
        CboValue1.Items.Add("Sales")
        CboValue1.Items.Add("Purchase")
        CboValue1.Items.Add("Payroll")
        CboValue1.Items.Add("Other Voucher Types")

        CboValue2.Items.Add("All")
        CboValue2.Items.Add("Journal")
        CboValue2.Items.Add("Receipt")
        CboValue2.Items.Add("Payment")
        CboValue2.Items.Add("Contra")
        CboValue2.Items.Add("Sales")
        CboValue2.Items.Add("Purchase")
        CboValue2.Items.Add("Payroll")
        CboValue2.Items.Add("Other Voucher Types")

        CboValue3.Items.Add("All")
        CboValue3.Items.Add("Journal")
        CboValue3.Items.Add("Receipt")
        CboValue3.Items.Add("Payment")
        CboValue3.Items.Add("Contra")
        CboValue3.Items.Add("Sales")
        CboValue3.Items.Add("Purchase")
        CboValue3.Items.Add("Payroll")
        CboValue3.Items.Add("Other Voucher Types")

        CboValue4.Items.Add("All")
        CboValue4.Items.Add("Journal")
        CboValue4.Items.Add("Receipt")
        CboValue4.Items.Add("Payment")
        CboValue4.Items.Add("Contra")
        CboValue4.Items.Add("Sales")
        CboValue4.Items.Add("Purchase")
        CboValue4.Items.Add("Payroll")
        CboValue4.Items.Add("Other Voucher Types")

        CboValue5.Items.Add("All")
        CboValue5.Items.Add("Journal")
        CboValue5.Items.Add("Receipt")
        CboValue5.Items.Add("Payment")
        CboValue5.Items.Add("Contra")
        CboValue5.Items.Add("Sales")
        CboValue5.Items.Add("Purchase")
        CboValue5.Items.Add("Payroll")
        CboValue5.Items.Add("Other Voucher Types")

        CboValue6.Items.Add("All")
        CboValue6.Items.Add("Journal")
        CboValue6.Items.Add("Receipt")
        CboValue6.Items.Add("Payment")
        CboValue6.Items.Add("Contra")
        CboValue6.Items.Add("Sales")
        CboValue6.Items.Add("Purchase")
        CboValue6.Items.Add("Payroll")
        CboValue6.Items.Add("Other Voucher Types")

        CboValue7.Items.Add("All")
        CboValue7.Items.Add("Journal")
        CboValue7.Items.Add("Receipt")
        CboValue7.Items.Add("Payment")
        CboValue7.Items.Add("Contra")
        CboValue7.Items.Add("Sales")
        CboValue7.Items.Add("Purchase")
        CboValue7.Items.Add("Payroll")
        CboValue7.Items.Add("Other Voucher Types")

        CboValue8.Items.Add("All")
        CboValue8.Items.Add("Journal")
        CboValue8.Items.Add("Receipt")
        CboValue8.Items.Add("Payment")
        CboValue8.Items.Add("Contra")
        CboValue8.Items.Add("Sales")
        CboValue8.Items.Add("Purchase")
        CboValue8.Items.Add("Payroll")
        CboValue8.Items.Add("Other Voucher Types")
    End Sub
#End Region


#Region "Amount"
    ''' <summary>
    ''' Appends the four numeric comparison operators to all eight filter combo boxes. Anything
    ''' already in those lists stays in front of them unless ClearFilter has emptied the lists
    ''' first.
    ''' </summary>
    Private Sub Amount()
        CboFilter1.Items.Add("Equals")
        CboFilter1.Items.Add("Not Equals")
        CboFilter1.Items.Add("Greater Than")
        CboFilter1.Items.Add("Lesser Than")

        CboFilter2.Items.Add("Equals")
        CboFilter2.Items.Add("Not Equals")
        CboFilter2.Items.Add("Greater Than")
        CboFilter2.Items.Add("Lesser Than")

        CboFilter3.Items.Add("Equals")
        CboFilter3.Items.Add("Not Equals")
        CboFilter3.Items.Add("Greater Than")
        CboFilter3.Items.Add("Lesser Than")

        CboFilter4.Items.Add("Equals")
        CboFilter4.Items.Add("Not Equals")
        CboFilter4.Items.Add("Greater Than")
        CboFilter4.Items.Add("Lesser Than")

        CboFilter5.Items.Add("Equals")
        CboFilter5.Items.Add("Not Equals")
        CboFilter5.Items.Add("Greater Than")
        CboFilter5.Items.Add("Lesser Than")

        CboFilter6.Items.Add("Equals")
        CboFilter6.Items.Add("Not Equals")
        CboFilter6.Items.Add("Greater Than")
        CboFilter6.Items.Add("Lesser Than")

        CboFilter7.Items.Add("Equals")
        CboFilter7.Items.Add("Not Equals")
        CboFilter7.Items.Add("Greater Than")
        CboFilter7.Items.Add("Lesser Than")

        CboFilter8.Items.Add("Equals")
        CboFilter8.Items.Add("Not Equals")
        CboFilter8.Items.Add("Greater Than")
        CboFilter8.Items.Add("Lesser Than")

    End Sub
#End Region

#Region "Clear Value"
    ''' <summary>
    ''' Resets all eight value combo boxes. Setting Text to empty clears any value the user typed
    ''' into the editable box, and clearing Items removes the list and its selection.
    ''' </summary>
    Private Sub ClearValue()
        CboValue1.Text = ""
        CboValue2.Text = ""
        CboValue3.Text = ""
        CboValue4.Text = ""
        CboValue5.Text = ""
        CboValue6.Text = ""
        CboValue7.Text = ""
        CboValue8.Text = ""

        CboValue1.Items.Clear()
        CboValue2.Items.Clear()
        CboValue3.Items.Clear()
        CboValue4.Items.Clear()
        CboValue5.Items.Clear()
        CboValue6.Items.Clear()
        CboValue7.Items.Clear()
        CboValue8.Items.Clear()
    End Sub
#End Region
#Region "Clear Filter"
    ''' <summary>
    ''' Resets all eight filter combo boxes in the same text-then-items order, so Filter or Amount
    ''' can then refill them without leftover operators.
    ''' </summary>
    Private Sub ClearFilter()
        CboFilter1.Text = ""
        CboFilter2.Text = ""
        CboFilter3.Text = ""
        CboFilter4.Text = ""
        CboFilter5.Text = ""
        CboFilter6.Text = ""
        CboFilter7.Text = ""
        CboFilter8.Text = ""

        CboFilter1.Items.Clear()
        CboFilter2.Items.Clear()
        CboFilter3.Items.Clear()
        CboFilter4.Items.Clear()
        CboFilter5.Items.Clear()
        CboFilter6.Items.Clear()
        CboFilter7.Items.Clear()
        CboFilter8.Items.Clear()
    End Sub
#End Region
#Region "Clear Field"
    ''' <summary>
    ''' Resets all eight field combo boxes so Field can reload them from an empty state; until it
    ''' does, the SelectedItem reads in Value have nothing to return.
    ''' </summary>
    Private Sub ClearField()
        CboField1.Text = ""
        CboField2.Text = ""
        CboField3.Text = ""
        CboField4.Text = ""
        CboField5.Text = ""
        CboField6.Text = ""
        CboField7.Text = ""
        CboField8.Text = ""

        CboField1.Items.Clear()
        CboField2.Items.Clear()
        CboField3.Items.Clear()
        CboField4.Items.Clear()
        CboField5.Items.Clear()
        CboField6.Items.Clear()
        CboField7.Items.Clear()
        CboField8.Items.Clear()
    End Sub
#End Region

End Class
