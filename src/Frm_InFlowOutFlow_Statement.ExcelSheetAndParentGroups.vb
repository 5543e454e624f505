' Builds an Excel summary sheet from the first table of the shared dataset held in
' GlobalVariable1.cDs, using a navigation form's grid as the source that is copied through the
' clipboard, then tidies and enriches the active sheet. The export adds a sheet after the active
' one, writes headers from the table, pastes the rows beneath and formats columns whose grid Tag
' is "N", "c" or "D". Delete_DupHeader drops a repeated header row, and Add_ParentPriGrp_OBCB
' fills the Parent and PrimaryGroup columns by matching the ledger names in column B against
' ledgers read over Tally ODBC. All three work on whichever sheet is active, and the export leaves
' its new sheet active, so the later routines act on it only if no other sheet is activated in
' between.
Imports Microsoft.Office.Interop
Imports System.Data.Odbc
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    Private Sub Load_to_Excel_Sheet()
        Try
            Dim frm As New FrmNavigate
            Dim FRM4 = frm
            ' When the table is empty the grid stays unbound, its RowCount stays zero and the user
            ' is told nothing matched.
            If GlobalVariable1.cDs.Tables(0).Rows.Count <> 0 Then
                frm.DataGridView1.DataSource = GlobalVariable1.cDs.Tables(0)
            End If
            If frm.DataGridView1.RowCount = 0 Then
                MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The new sheet goes after the current sheet and becomes the active sheet, which every
            ' later ActiveSheet call relies on.
            Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "DayBook_Summary"
            Catch ex As Exception
                ' Renaming fails when a sheet with that name already exists, so a millisecond
                ' suffix is tried instead.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "DayBook_Summary" & "_" & Now.Millisecond
            End Try
            ' Grid columns are zero-based while Excel cells are one-based, so table column 0 lands
            ' in A1, column 2 in C1.
            For i As Integer = 0 To GlobalVariable1.cDs.Tables(0).Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = GlobalVariable1.cDs.Tables(0).Columns(i).ToString
            Next

            Dim Ar_ColTag As New ArrayList
            Try
                ' Collects the zero-based indexes of the tagged columns for the right-aligned
                ' Comma formatting further down; if reading a Tag throws, the indexes gathered so
                ' far are still used.
                For Each c As DataGridViewColumn In frm.DataGridView1.Columns
                    If c.Tag = "N" Or c.Tag = "c" Or c.Tag = "D" Then
                        Ar_ColTag.Add(c.Index)
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim xlSheet = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are left out of the copy because row 1 already holds them.
                frm.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                frm.DataGridView1.SelectAll()
                Dim Dataobj As String = TryCast(frm.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Dataobj, TextDataFormat.UnicodeText)
                ' The paste target starts at A2 and spans the grid's size, for example 4 columns
                ' and 10 rows give A2:D11.
                .Range("A2" & ":" & GlobalVariable1.ConvertToLetter(frm.DataGridView1.ColumnCount) & frm.DataGridView1.RowCount + 1, misValue).Select()
                .Paste()

                Clipboard.Clear()
            End With

            ' Records the final sheet name, including any millisecond suffix, in the shared list.
            GlobalVariable1.temp_sheetnames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ' From here on the sheet is reached through ActiveSheet rather than through xlSheet.
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.tab.colorindex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.usedrange.verticalalignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.usedrange.horizontalalignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before freezing keeps header row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Dim i As Integer
                For i = 0 To Ar_ColTag.Count - 1
                    ' Adds one to turn the grid index into an Excel column, so index 2 formats
                    ' column C; this overrides the left alignment set on the used range above.
                    Globals.ThisAddIn.Application.ActiveSheet.columns(Ar_ColTag(i) + 1).select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Next
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.verticalalignment = Excel.XlVAlign.xlVAlignCenter 'added on 150921
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'added on 150921
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True 'added on 150921
            ' Autofit runs again because the Comma style and the header changes alter column
            ' widths.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Me.Close()
            frm.Hide()
            frm.Dispose()
            FRM4 = Nothing
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' Any failure restores the cursor and shows the message, leaving whatever was already
            ' written on the sheet.
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Removes row 2 of the active sheet when A2 reads "Date", shifting the rows below up, with
    ''' alerts and screen updating turned off while it runs.
    ''' </summary>
    Private Sub Delete_DupHeader()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim str As String = Nothing


        str = Globals.ThisAddIn.Application.Range("A2").Value

        If str = "Date" Then
            Globals.ThisAddIn.Application.Rows("2:2").Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.Range("A1").Select()

        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Add_ParentPriGrp_OBCB()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim pColHead As String = Nothing
        Dim pPriGrp As String = Nothing
        Dim unformatedData As String

        Try
            Globals.ThisAddIn.Application.Range("A2").Select()
            ' Searches after A2 by rows, case-insensitively and on partial text; if no cell
            ' matches, Select throws and the catch leaves the column part unset.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            pColHead = Globals.ThisAddIn.Application.Selection.address
            ' The result is later joined with a sheet row number to form a cell address in this
            ' column.
            pColHead = GlobalVariable1.REMOVEALPHA(pColHead)
            Globals.ThisAddIn.Application.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            pPriGrp = Globals.ThisAddIn.Application.Selection.address
            pPriGrp = GlobalVariable1.REMOVEALPHA(pPriGrp)
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        ' Selects from B2 down to the last filled cell before the first blank, so the ledger names
        ' read are only those in this contiguous block.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        unformatedData = Clipboard.GetText()

        Try
            ' Trim drops the trailing line break of the copied text, so splitting does not add an
            ' empty last name.
            unformatedData = unformatedData.Replace(ControlChars.Quote, "").Trim()
            GlobalVariable1.HttpReplace()
        Catch ex As Exception

        End Try

        AryLedgerName.Clear()
        If (unformatedData = Nothing) Then

        Else

            ' Each list position i matches sheet row i + 2, for example index 0 is row 2.
            Dim stringList = unformatedData.Split({Environment.NewLine}, StringSplitOptions.None)
            Dim s As String
            For Each s In stringList
                AryLedgerName.Add(s)
            Next

        End If
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.Range("A2").Select()
        Try

            Dim odbcConnx As New OdbcConnection()
            Dim dataTable As New DataTable()

            Try
                ' The pointer size tells a 32-bit process (4) from a 64-bit one (8), and each uses
                ' its own DSN on port 9000.
                If System.IntPtr.Size = 4 Then
                    odbcConnx = New OdbcConnection("DSN=TallyODBC_9000;" + _
                    "PORT=9000;" + _
                    "DRIVER=Tally ODBC Driver;" + _
                    "SERVER={(local)}")
                ElseIf System.IntPtr.Size = 8 Then
                    odbcConnx = New OdbcConnection("DSN=TallyODBC64_9000;" + _
                    "PORT=9000;" + _
                    "DRIVER=Tally ODBC Driver;" + _
                    "SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim query As String = Nothing

            query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

            ' A failure to open reaches the outer catch and is shown to the user, and the sheet
            ' keeps its current values.
            odbcConnx.Open()
            Try
                Dim myadapter As New OdbcDataAdapter(query, odbcConnx)
                myadapter.Fill(dataTable)
            Finally
                odbcConnx.Close()
            End Try

            ' Every ledger returned is compared with every name from the sheet ignoring case, so
            ' each matching row, duplicates included, receives that ledger's parent and primary
            ' group.
            For Each Drow As DataRow In dataTable.Rows
                For i As Integer = 0 To AryLedgerName.Count - 1
                    If LCase(Drow(0)) = LCase(AryLedgerName(i).ToString()) Then

                        Dim RangeHeadParent As String = Nothing
                        Dim RangeHeadPriGrp As String = Nothing
                        ' For example a match at index 3 writes to row 5 of the Parent and
                        ' PrimaryGroup columns.
                        RangeHeadParent = pColHead & (i + 2)
                        RangeHeadPriGrp = pPriGrp & (i + 2)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(RangeHeadParent & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Drow(1)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(RangeHeadPriGrp & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Drow(2)
                    End If
                Next
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Alerts and screen updating are turned back on after the lookup, whether it succeeded or
        ' its error was shown.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
