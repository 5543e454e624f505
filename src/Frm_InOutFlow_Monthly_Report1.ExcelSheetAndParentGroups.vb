' Copies the first table of cDs into a new Excel worksheet, formats it, and fills ledger details
' into report columns. Load_to_Excel_Sheet binds the table to a hidden FrmNavigate grid, copies
' the grid's data rows through the clipboard and pastes them under a header row built from the
' column names. Delete_DupHeader removes row 2 when it repeats the "Date" header.
' Add_ParentPriGrp_OBCB reads ledger names from column B of the active sheet, queries all ledgers
' over Tally ODBC, and writes each match's parent and primary group into the columns found under
' the "Parent" and "PrimaryGroup" headers. All three routines work on the active sheet, and the
' first and last also share the clipboard.
Imports T_CAAT.GlobalVariable1
Imports Microsoft.Office.Interop
Imports PRISAREX_GRD.GridClass1
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel


Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid on a new FrmNavigate form is used only to produce clipboard text for the paste. ab
    ''' and ac refer to the same instance.
    ''' </summary>
    Private Sub Load_to_Excel_Sheet()
        Try

            Dim ab As FrmNavigate
            Dim ac As FrmNavigate
            ab = New FrmNavigate
            ac = ab

            ' The grid is bound only when the table has rows, so an empty table leaves RowCount at
            ' 0 and the routine exits after the message.
            If cDs.Tables(0).Rows.Count <> 0 Then
                ab.DataGridView1.DataSource = cDs.Tables(0)
            End If

            If ab.DataGridView1.RowCount = 0 Then
                MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ab.Dispose()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            ' Worksheets.Add with the current active sheet as its Before argument inserts the new
            ' sheet in front of it and makes it active. Every later ActiveSheet call therefore
            ' targets the new sheet.
            Dim worksheets As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)

            Try
                ' Renaming to an existing sheet name throws. The fallback appends the current
                ' millisecond (0 to 999), for example "DayBook_Summary_347". A second clash goes
                ' to the outer Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "DayBook_Summary"
            Catch
                Globals.ThisAddIn.Application.ActiveSheet.Name = "DayBook_Summary_" & Now.Millisecond
            End Try


            ' Excel cells are 1-based, so DataTable column i becomes sheet column i + 1 in row 1.
            For i As Integer = 0 To cDs.Tables(0).Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = cDs.Tables(0).Columns(i).ToString
            Next

            'Format column number and left
            Dim myarr As New ArrayList
            Try
                ' The 0-based indexes of columns tagged "N", "c" or "D" are saved for right
                ' alignment and the Comma style later. An error while reading tags leaves the list
                ' partly filled.
                For Each dc As DataGridViewColumn In ab.DataGridView1.Columns
                    If dc.Tag = "N" Or dc.Tag = "c" Or dc.Tag = "D" Then
                        myarr.Add(dc.Index)
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Header text is left out of the clipboard because row 1 already holds the
                ' headers. The paste target spans ColumnCount columns and RowCount rows starting
                ' at A2, so 5 columns and 10 rows give A2:E11.
                ab.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ab.DataGridView1.SelectAll()
                Dim originaldata As String = TryCast(ab.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(originaldata, TextDataFormat.UnicodeText)

                .Range("A2:" & ConvertToLetter(ab.DataGridView1.ColumnCount) & ab.DataGridView1.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' The sheet name is recorded in temp_sheetnames. Code after releaseObject1 reaches the
            ' sheet again through ActiveSheet rather than xlSheet.
            GlobalVariable1.temp_sheetnames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33



            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes keeps header row 1 fixed while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                ' The saved grid index is 0-based, so index 2 becomes Excel column 3 (C).
                For i As Integer = 0 To myarr.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.columns(myarr(i) + 1).select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Next
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            ' Row 1 is centered here, after the whole used range was left-aligned above, so only
            ' the headers end up centered.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' The report form is closed before the helper grid form is hidden and disposed.
            Me.Close()
            ab.Hide()
            ab.Dispose()
            ac = Nothing

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Looks only at A2 of the active sheet. When it reads exactly "Date", row 2 is deleted and the
    ''' rows below shift up.
    ''' </summary>
    Private Sub Delete_DupHeader()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim mystr As String = Nothing
        mystr = Globals.ThisAddIn.Application.Range("A2").Value
        If mystr = "Date" Then
            Globals.ThisAddIn.Application.Rows("2:2").select
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.Range("A1").select
        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Column letters come from header searches, and ledger names come from B2 down to the last
    ''' filled cell before a gap.
    ''' </summary>
    Private Sub Add_ParentPriGrp_OBCB()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim ParStrCell As String = Nothing
        Dim PriStrRow As String = Nothing
        Dim FormulaStr As String = Nothing
        Try
            Dim rng1 As Object
            Dim rng2 As Object

            ' Find starts after A2, searches row by row, matches part of a cell's text, ignores
            ' case and wraps back to row 1. If either search returns Nothing, the Select call
            ' throws, the Catch swallows it, and the column strings stay Nothing.
            Globals.ThisAddIn.Application.Range("A2").Select()
            rng1 = Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(
      What:="Parent",
      After:=Globals.ThisAddIn.Application.ActiveCell,
      LookIn:=XlFindLookIn.xlFormulas,
      LookAt:=XlLookAt.xlPart,
      SearchOrder:=XlSearchOrder.xlByRows,
      SearchDirection:=XlSearchDirection.xlNext,
      MatchCase:=False,
      SearchFormat:=False)

            rng1.Select()


            ' REMOVEALPHA's result is later joined with a row number to form a cell reference, so
            ' it is expected to be the column part of the address.
            ParStrCell = Globals.ThisAddIn.Application.Selection.Address
            ParStrCell = REMOVEALPHA(ParStrCell)


            Globals.ThisAddIn.Application.Range("A2").Select()
            rng2 = Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(
                       What:="PrimaryGroup",
                       After:=Globals.ThisAddIn.Application.ActiveCell,
                       LookIn:=XlFindLookIn.xlFormulas,
                       LookAt:=XlLookAt.xlPart,
                       SearchOrder:=XlSearchOrder.xlByRows,
                       SearchDirection:=XlSearchDirection.xlNext,
                       MatchCase:=False,
                       SearchFormat:=False)


            rng2.Select()

            PriStrRow = Globals.ThisAddIn.Application.Selection.Address
            PriStrRow = REMOVEALPHA(PriStrRow)
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        ' End(xlDown) stops at the last non-empty cell before a gap, so names below a blank cell
        ' are not read.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()

        FormulaStr = Clipboard.GetText()
        Try
            ' Trim also drops the trailing line break of the copied text. "Cash" CRLF "Bank" CRLF
            ' becomes two entries, with no empty third entry.
            FormulaStr = FormulaStr.Replace(Chr(34), "").Trim
            HttpReplace()
        Catch ex As Exception
        End Try

        AryLedgerName.Clear()
        ' With no copied text, AryLedgerName stays empty and no cells are written.
        If FormulaStr = Nothing Then
        Else
            Dim s As String() = FormulaStr.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            For Each str As String In s
                AryLedgerName.Add(str)
            Next
        End If

        ' Clears Excel's copy mode left by the Copy above.
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.Range("A2").Select()


        Try
            Dim con As New System.Data.Odbc.OdbcConnection
            Dim dt_100 As New System.Data.DataTable
            Try
                ' IntPtr.Size gives the process bitness (4 bytes for 32-bit, 8 for 64-bit), which
                ' selects the matching DSN on port 9000.
                If IntPtr.Size = 4 Then
                    '32-bit system
                    con = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    '64-bit system
                    con = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim sql100 As String = Nothing
            ' The columns are read by position below: 0 is the name, 1 the parent and 2 the
            ' primary group.
            sql100 = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
            con.Open()

            Try
                Dim cmd100 As System.Data.Odbc.OdbcDataAdapter = New System.Data.Odbc.OdbcDataAdapter(sql100, con)
                cmd100.Fill(dt_100)
            Finally
                con.Close()
            End Try

            ' Every ledger is compared with every copied name, so the work grows with the ledger
            ' count times the row count.
            For Each myrow100 As DataRow In dt_100.Rows
                For i As Integer = 0 To AryLedgerName.Count - 1
                    ' Both the ledger name from the list and the sheet entry are lowercased before
                    ' comparing, so the match ignores case. Every sheet row with that name is
                    ' filled, so duplicate names all get the same values.
                    If LCase(myrow100(0)) = LCase(AryLedgerName(i).ToString) Then

                        Dim parCell As String = Nothing
                        Dim priCell As String = Nothing

                        ' List index i maps to sheet row i + 2 because the names were copied from
                        ' B2. For example, i = 0 with column D gives D2.
                        parCell = ParStrCell & (i + 2)
                        priCell = PriStrRow & (i + 2)

                        Globals.ThisAddIn.Application.ActiveSheet.Range(parCell & "").Select()
                        ' FormulaR1C1 takes the plain text value, which then shows in the cell.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = myrow100(1)

                        Globals.ThisAddIn.Application.ActiveSheet.Range(priCell & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = myrow100(2)

                    End If
                Next
            Next
        Catch ex As Exception

        End Try

        ' Alerts and screen updating are restored here, after the ODBC part has caught its own
        ' errors.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


End Class
