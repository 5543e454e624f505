' Fills two combo boxes on the day book filter form with the names of voucher types that have at
' least one voucher, read over an ODBC data source. Each method opens an ADO connection through a
' DSN chosen by process bitness and loads the query result into a temporary worksheet through an
' Excel QueryTable. It then copies the name column to the clipboard, splits that text into combo
' items and deletes the sheet. The two methods run the same steps and differ only in the combo box
' they fill. Both turn Excel screen updating and alerts off while they work and bracket the work
' with the shared progress bar.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop

Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the names of voucher types that have vouchers into CboValue3.
    ''' </summary>
    Private Sub LoadVoucherType2()
        ' Turning screen updating off hides the temporary sheet while it is added, filled and
        ' deleted. Turning alerts off lets the later sheet delete proceed without a confirmation
        ' prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim cn1 As Object = Nothing
        Try


            Dim fieldList As String = Nothing
            Dim queryFilter As String = Nothing
            Dim queryTable1 As String = Nothing

            ' The query selects each voucher type's name and voucher count under readable aliases
            ' and keeps only rows whose count is above zero, so types with no vouchers never reach
            ' the combo.
            fieldList = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            queryFilter = "$_TotalVouchers > 0"
            queryTable1 = "VoucherType"

            GlobalVariable1.STartProgressBar()

            Dim rs As Object


            cn1 = Nothing


            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
            ' matches the bitness of the running process.
            If IntPtr.Size = 4 Then
                Try
                    cn1 = CreateObject("ADODB.Connection")
                    cn1.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    ' A failed open is reported as the data source not being available, and the
                    ' method returns before any sheet is created.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            ElseIf IntPtr.Size = 8 Then
                Try
                    cn1 = CreateObject("ADODB.Connection")
                    cn1.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            End If

            Dim recordsAffected As Integer = 1
            Try

                rs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset
                ' and adLockOptimistic.
                rs.CursorLocation = 3
                ' With the values above, the text becomes "Select $Name as [Name],$_TotalVouchers
                ' as [Total Vouchers] from  VoucherType where $_TotalVouchers > 0".
                rs.Open("Select " + fieldList + " from  " + queryTable1 + " where " + queryFilter + " ",
                            cn1, 1, 3)

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim TempSheet As Object = Nothing
            Try
                ' Sheets.Add makes the new sheet active, so ActiveSheet below refers to it, while
                ' TempSheet keeps a handle for removing it later.
                TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Naming fails if the workbook already has a sheet called VoucherType. The
                    ' error is swallowed and the sheet keeps its default name, which the later
                    ' steps do not rely on.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
                Catch ex As Exception

                End Try

                Dim que As Excel.QueryTable
                ' The QueryTable is bound to the open recordset and writes to A1 of the new sheet,
                ' with field names in row 1 and one row per voucher type below.
                que =
                    Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs,
                                Destination:=Globals.ThisAddIn.Application.Worksheets(
                                Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New System.Data.DataSet
                ' Refresh pulls the rows onto the sheet, after which the connection is no longer
                ' needed. Clearing cn1 keeps the Finally block from closing it a second time.
                que.Refresh()
                cn1.Close()
                cn1 = Nothing




                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects the header row from A1 to the last filled cell on its right and strips
                ' any dollar sign from those header texts.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                    Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                fieldList = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"

                ' The two headers are then written explicitly, so row 1 reads Name and Total
                ' Vouchers whatever the replace left behind.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"
                ' Selecting from A2 down to the end of the filled block takes only the name column
                ' and leaves out the header.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                    Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()


                ' The names travel through the clipboard: copied cells come back as text with one
                ' line per row, so splitting on line breaks gives one combo item per name.
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim sHTML As String = Clipboard.GetText
                Try
                    ' Removes double quotes from the names. Trim drops surrounding whitespace, so
                    ' a trailing line break does not add an empty last item; for the names Sales
                    ' and Receipt, the text splits into exactly two items.
                    sHTML = sHTML.Replace("""", "").Trim()
                Catch ex As Exception

                End Try
                Dim asHTML() As String = sHTML.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                For Each Value As String In asHTML
                    CboValue3.Items.Add(Value)
                Next
                ' Selecting the temporary sheet makes it the selected sheet, so the delete below
                ' removes it. Because alerts are off, Excel does not ask for confirmation.
                TempSheet.Select()

                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' If any sheet step fails, the temporary sheet is removed here, the display
                ' settings are restored and the error text is shown.
                If TempSheet IsNot Nothing Then TempSheet.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' Errors outside the inner handlers only stop the progress bar and show no message.
            GlobalVariable1.EndProgressBar()
        Finally
            ' A failed query or sheet step must not leave the connection open.
            If cn1 IsNot Nothing AndAlso cn1.State <> 0 Then cn1.Close()
        End Try

        ' Restores Excel display settings after both the normal path and the outer handler.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Runs the same steps as LoadVoucherType2 on the same voucher type query but fills CboValue4
    ''' instead of CboValue3.
    ''' </summary>
    Private Sub LoadVoucherType3()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim cn1 As Object = Nothing
        Try


            Dim fieldList As String = Nothing
            Dim queryFilter As String = Nothing
            Dim queryTable1 As String = Nothing

            fieldList = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            queryFilter = "$_TotalVouchers > 0"
            queryTable1 = "VoucherType"

            GlobalVariable1.STartProgressBar()

            Dim rs As Object


            cn1 = Nothing


            ' Uses the same bitness check as LoadVoucherType2 to pick the 32-bit or 64-bit DSN.
            If IntPtr.Size = 4 Then
                Try
                    cn1 = CreateObject("ADODB.Connection")
                    cn1.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            ElseIf IntPtr.Size = 8 Then
                Try
                    cn1 = CreateObject("ADODB.Connection")
                    cn1.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            End If

            Dim recordsAffected As Integer = 1
            Try

                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                ' Builds the same query text as LoadVoucherType2, limited to voucher types whose
                ' count is above zero.
                rs.Open("Select " + fieldList + " from  " + queryTable1 + " where " + queryFilter + " ",
                            cn1, 1, 3)

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim TempSheet As Object = Nothing
            Try
                TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' As in LoadVoucherType2, a naming clash is ignored and the sheet keeps its
                    ' default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
                Catch ex As Exception

                End Try

                Dim que As Excel.QueryTable
                que =
                    Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs,
                                Destination:=Globals.ThisAddIn.Application.Worksheets(
                                Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New System.Data.DataSet
                ' Clearing cn1 after Close leaves nothing open for the Finally block to close.
                que.Refresh()
                cn1.Close()
                cn1 = Nothing




                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                    Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                fieldList = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                    Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()


                Globals.ThisAddIn.Application.Selection.Copy()
                Dim sHTML As String = Clipboard.GetText
                Try
                    sHTML = sHTML.Replace("""", "").Trim()
                Catch ex As Exception

                End Try
                Dim asHTML() As String = sHTML.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                For Each Value As String In asHTML
                    ' This is the only step that differs from LoadVoucherType2: the names go to
                    ' CboValue4.
                    CboValue4.Items.Add(Value)
                Next
                TempSheet.Select()

                ' Removes the temporary sheet without a prompt because alerts are still off.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' On failure, the temporary sheet is removed and the display settings are restored
                ' before the message appears.
                If TempSheet IsNot Nothing Then TempSheet.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            ' A failed query or sheet step must not leave the connection open.
            If cn1 IsNot Nothing AndAlso cn1.State <> 0 Then cn1.Close()
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
