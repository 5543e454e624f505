' Reads the current-year begin date from an ODBC data source into a temporary worksheet, turns it
' into a four-digit year and puts that year in FinYear and Txt_StartYear. TallyCrush opens an ADO
' connection and recordset, loads the recordset into the sheet through a QueryTable, transposes
' and formats it, and reads the formatted date back through the clipboard. The temporary sheet is
' then deleted. Connection failures set CrushTally to "Yes" and return before any sheet is made.
' The remaining handlers limit Txt_StartYear to digits within a year range and keep the two option
' checkboxes from both being on.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Alerts and screen updating are turned off for the whole run, and the Finally block turns
    ''' them back on whether the run succeeds or fails.
    ''' </summary>
    Private Sub TallyCrush()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim myADODBConnection As Object = Nothing
        Try
            Dim mystring As String = Nothing
            Dim mytable As String = Nothing
            mystring = "$_ThisYearBeg as [This Year Begin Date]"
            mytable = "StatCompanyOperations"
            Call STartProgressBar()
            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim myRset As Object = Nothing
            Try
                ' The DSN is chosen by process bitness: a pointer size of 4 bytes means a 32-bit
                ' process and 8 bytes means a 64-bit one.
                If IntPtr.Size = 4 Then '32 or 64-bit process detector
                    myADODBConnection = CreateObject("ADODB.Connection")
                    myADODBConnection.Open("DSN=TallyODBC_9000;") 'Load from the ODBC commponent
                ElseIf IntPtr.Size = 8 Then
                    myADODBConnection = CreateObject("ADODB.Connection")
                    myADODBConnection.Open("DSN=TallyODBC64_9000;") 'Load from the ODBC commponent
                End If
            Catch ex As Exception
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                CrushTally = "Yes"
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' Failures of HttpReplace are ignored here and at each later call except the one in
            ' the query catch block.
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            Dim i As Integer = 1
            Try
                myRset = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor; the open arguments 1 and 3 are a
                ' keyset cursor with optimistic locking.
                myRset.CursorLocation = 3
                ' With the values above this runs "Select $_ThisYearBeg as [This Year Begin Date]
                ' from  StatCompanyOperations ".
                myRset.Open("Select " + mystring + " from  " + mytable + " ", myADODBConnection, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                myADODBConnection.Close()
                myADODBConnection = Nothing
                Call HttpReplace()
                Call EndProgressBar()
                ' A failed connection or query sets this flag.
                CrushTally = "Yes"
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference relies
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' If the name is already taken, a millisecond suffix is used instead, for example
                ' "StartYear_512".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is bound to the open recordset with output starting at A1, so the
            ' header row lands in row 1.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=myRset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet()
            ' Refresh copies the recordset rows into the sheet. The recordset and connection are
            ' closed only after that.
            qt.Refresh()
            ' The recordset and connection are closed only after Refresh has copied the data into
            ' the sheet.
            myRset.Close()
            myRset = Nothing
            myADODBConnection.Close()
            myADODBConnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The header row is selected out to its last contiguous cell, and "$" is stripped
                ' from every header in it.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Despite its name this is a row index, one past the used rows. With a header and
                ' one data row it is 3, so the block is pasted transposed at A3.
                Dim FinalColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" + CStr(FinalColumn)).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Rows are deleted from the bottom up to row 1, so each deletion leaves the rows
                ' still to be deleted in place. The transposed block moves up to A1, with the date
                ' in B1.
                For i = FinalColumn - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splitting at column 1 and freezing keeps column A visible while scrolling right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    ' B1 gets a fixed date format so that copying it puts text such as
                    ' "Apr-01-2023" on the clipboard.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    Dim VarCell As String
                    VarCell = Clipboard.GetText()
                    Txt_StartYear.Text = VarCell
                    Try
                        ' When the conversion succeeds, the text becomes, for example,
                        ' "01-04-2023", so its last four characters are the year "2023".
                        VarCell = Format(CDate(VarCell), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    FinYear = VarCell.Substring(VarCell.Length - 4)
                    Txt_StartYear.Text = FinYear
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted by name first, with a fallback to the saved sheet
                    ' object. Alerts are off so Excel asks for no confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                Call EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            Call EndProgressBar()
        Catch ex As Exception
            Call EndProgressBar()
            If myADODBConnection IsNot Nothing Then myADODBConnection.Close()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
    ''' <summary>
    ''' Only backspace (code 8) and the digits 0 to 9 (codes 48 to 57) get through; setting Handled
    ''' drops every other key.
    ''' </summary>
    Private Sub Txt_StartYear_KeyPress(sender As Object, ByVal e As KeyPressEventArgs) Handles Txt_StartYear.KeyPress
        If (Not (Asc(e.KeyChar) = 8)) Then
            If (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty or non-numeric text skips validation. Otherwise the text is compared as a number, so
    ''' 2100 and above or 1900 and below is rejected and cleared, and 1901 to 2099 clears the error.
    ''' </summary>
    Private Sub Txt_StartYear_Leave(sender As Object, ByVal e As EventArgs) Handles Txt_StartYear.Leave
        If Not IsNumeric(Txt_StartYear.Text) Then
            Exit Sub
        End If
        If Txt_StartYear.Text >= 2100 Then
            ErrorProvider1.SetError(Txt_StartYear, "Please enter a value less then 2100")
            Txt_StartYear.Text = ""
        ElseIf Txt_StartYear.Text <= 1900 Then
            ErrorProvider1.SetError(Txt_StartYear, "Please enter a value greater then 1900")
            Txt_StartYear.Text = ""
        ElseIf Txt_StartYear.Text <= 2100 And Txt_StartYear.Text >= 1900 Then
            ErrorProvider1.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Checking this box clears Chk_ShowNetTrans, while unchecking it leaves that box as it is.
    ''' </summary>
    Private Sub Chk_ShowPerc_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ShowPerc.CheckedChanged
        If Chk_ShowPerc.Checked = True Then
            Chk_ShowNetTrans.Checked = False
        End If
    End Sub
End Class
