' Fetches a starting-period value through an ODBC data source and places it in Txt_StartingPeriod,
' using a temporary Excel worksheet as the staging area. TallyCrush switches off Excel alerts and
' screen updating, opens an ADODB connection and recordset, and binds the recordset to a
' QueryTable on a new sheet. It then cleans the header, turns the result column into a row, reads
' B1 through the clipboard and deletes the sheet. A failed connection exits without a message,
' while a failed query sets CrushTally to "Yes" and tells the user. The two button handlers open a
' help topic and a modal tip dialog.
Imports Microsoft.Office.Interop

Partial Public Class Frm_TCAATRSF
    Inherits System.Windows.Forms.Form

#Region "CrashTally"
    Private Sub TallyCrush()


        ' Alerts are turned off so the sheet rename and delete below run without Excel prompts;
        ' the connection-failure path turns screen updating back on before it leaves.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False


        Try

            Dim ls_cmp_period_Field, ls_stat_table As String
            ls_cmp_period_Field = Nothing : ls_stat_table = Nothing


            ' The field is requested with a leading "$" and an alias; later, any "$" is stripped
            ' from the header row and A1 is set to the same caption anyway.
            ls_cmp_period_Field = "$" & "StartingFrom as [Starting From]"
            ls_stat_table = "StatCompanyOperations"


            STartProgressBar()


            Dim QryTbl As Excel.QueryTable


            Dim connobject = Nothing
            Dim rs = Nothing

            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN follows
                ' the bitness of the host process, not the OS; if neither applies, connobject
                ' stays Nothing and the query step fails.
                If IntPtr.Size = 4 Then   '32 Bit Platform
                    connobject = CreateObject("ADODB.Connection")
                    connobject.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then  '64 bit Platform
                    connobject = CreateObject("ADODB.Connection")
                    connobject.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' An unreachable data source ends the routine with no message shown.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try

                HttpReplace()

            Catch ex As Exception

            End Try

            Dim i As Integer = 1

            Try

                ' Open the  table
                rs = CreateObject("ADODB.Recordset")
                ' These are the standard ADO constants: 3 is a client-side cursor; in Open, 1 is a
                ' keyset cursor and 3 is optimistic locking.
                rs.CursorLocation = 3
                ' Pass the Query to the Recordset.
                rs.Open("Select " & ls_cmp_period_Field & " from  " & ls_stat_table & " " & "", connobject, 1, 3)

                Try

                    HttpReplace()

                Catch ex As Exception

                End Try

            Catch ex As Exception

                HttpReplace()

                EndProgressBar()
                ' CrushTally is a flag outside this method, set to "Yes" when the query cannot
                ' run.
                CrushTally = "Yes"


                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try

            Try

                HttpReplace()

            Catch ex As Exception

            End Try

            ' Add the New Sheet 
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                'Change name of this Sheet
                Globals.ThisAddIn.Application.ActiveSheet.name = "StartYear"

            Catch ex As Exception
                ' The rename fails when a "StartYear" sheet already exists; the fallback appends
                ' the current millisecond (0–999), e.g. "StartYear_437".
                Globals.ThisAddIn.Application.ActiveSheet.name = "StartYear_" & Now.Millisecond

            End Try
            ' This reference is kept so the staging sheet can be deleted at the end, by name or
            ' directly if that fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()

            Catch ex As Exception

            End Try


            ' Create the Connection with the New Sheet 
            QryTbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet

            ' Refresh copies the recordset rows onto the sheet from A1; after that the connection
            ' is no longer needed and is closed.
            QryTbl.Refresh()


            connobject.Close()

            connobject = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' Worked example: a header plus 3 values in column A gives 4 used rows, so
                ' rowcount is 5. The block is copied and pasted transposed at A5, so the header
                ' lands in A5 and the values in B5:D5. The loop then deletes rows 4 down to 1,
                ' moving that row up to row 1.
                Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()


                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowcount & "").Select()

                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                For i = (rowcount - 1) To 1 Step -1

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 and freezing keeps the caption in column A visible
                    ' while scrolling right.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try


                Try

                    ' After the transpose, B1 holds the first value; it goes to the text box
                    ' through a clipboard copy, and any failure leaves the box unchanged.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try
                Try

                    Dim Abc As String = Windows.Forms.Clipboard.GetText()
                    Txt_StartingPeriod.Text = Abc

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' Alerts stay off so Excel does not ask to confirm the sheet deletion; they are
                ' turned back on right after.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch ex As Exception

                ' Any failure while reshaping ends the progress bar and turns alerts back on, and
                ' the staging sheet is not deleted.
                EndProgressBar()


                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try


        Catch ex As Exception

        End Try

    End Sub

#End Region


    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' Opens the form's help file at a named topic; errors from a missing file are
            ' swallowed.
            Windows.Forms.Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "RelativeSizeFactor.html")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' Shows the tip dialog modally, blocking this form until it closes.
        Dim dialog As New Frm_TCAAT_TipOftheDay()
        dialog.ShowDialog()
    End Sub
End Class
