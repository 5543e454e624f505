' Reads a "Starting From" value over ODBC into a scratch worksheet, reshapes it there and copies
' it into Txt_StartingPeriod. TallyCrush opens an ADO connection to a DSN chosen by process
' bitness, queries StatCompanyOperations into a recordset and drops it onto a new sheet through a
' QueryTable. The sheet is then transposed so that field names run down column A and values down
' column B. B1 is passed to the text box through the clipboard, and the sheet is deleted. If the
' query fails, CrushTally is set to "Yes" and the user is told to open the source application. The
' other two handlers open a help topic or the tip dialog.
Partial Public Class Frm_RepeatedTrans
    Inherits System.Windows.Forms.Form

    Private Sub TallyCrush()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim strReadings As String = Nothing
            Dim strtableOrview As String = Nothing

            ' The field carries a "$" prefix, so the header cell may arrive as "$Starting From"
            ' until the "$" is stripped further down.
            strReadings = "$StartingFrom as [Starting From]"
            strtableOrview = "StatCompanyOperations"

            GlobalVariable1.STartProgressBar()
            Dim cQT As Microsoft.Office.Interop.Excel.QueryTable
            Dim oConn As Object = Nothing
            Dim oRs As Object = Nothing
            Dim i As Integer
            ' Using DSN
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each case opens
                ' its own DSN; in any other case oConn stays Nothing.
                If IntPtr.Size = 4 Then
                    ' 32-bit: Use TallyODBC_9000
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ' 64-bit: Use TallyODBC64_9000
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot open, the progress bar is closed, screen updating is
                ' restored and the method returns without a message.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch : End Try
            i = 1
            Try

                oRs = CreateObject("ADODB.Recordset")
                ' Client-side cursor; in the Open call, 1 and 3 are the ADO values adOpenKeyset
                ' and adLockOptimistic.
                oRs.CursorLocation = 3 ' adUseClient
                oRs.Open("Select " & strReadings & " from  " & strtableOrview & " ", oConn, 1, 3)
                Try
                    HttpReplace()
                Catch : End Try
            Catch ex As Exception
                ' A failed query is treated as the source application not being open: the
                ' connection is closed, CrushTally is flagged "Yes" and the user is told.
                oConn.Close()
                HttpReplace()
                GlobalVariable1.EndProgressBar()
                CrushTally = "Yes"
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch : End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' The name is kept so the same sheet can be deleted at the end; if "StartYear" is
            ' already taken, a suffix is added, e.g. "StartYear_427".
            Dim startYearName As String = "StartYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = startYearName
            Catch
                startYearName = "StartYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = startYearName
            End Try
            Try
                Delimiters()
            Catch : End Try
            ' The QueryTable is bound to the open recordset and writes from A1 of the sheet just
            ' added.
            cQT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            GlobalVariable1.cDs = New DataSet

            Try
                cQT.Refresh()
            Finally
                ' The connection is closed whether or not Refresh succeeds; a Refresh failure then
                ' falls through to the outer empty Catch.
                oConn.Close()
            End Try
            oConn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' Strips "$" from every cell in the header row, out to the last filled cell on the
                ' right.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.Font.Bold = True
                Dim rowStartYear As Integer
                ' This is the first empty row below the data, e.g. a header plus one record gives
                ' 2 used rows, so rowStartYear is 3.
                rowStartYear = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowStartYear).Select()
                ' The block from A1 is pasted transposed, so header cells become column A and
                ' record values become column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Rows are deleted bottom-up so that earlier deletions do not shift the rows still
                ' to be removed; afterwards the transposed block starts at row 1.
                For i = rowStartYear - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Freezing at column 1 keeps the field names in column A visible.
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
                    ' After the transpose, B1 holds the first record's "Starting From" value.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try


                Try
                    Dim trialText = Clipboard.GetText
                    ' The clipboard is the only route from the sheet to the form here, and any
                    ' clipboard error leaves the text box unchanged.
                    Txt_StartingPeriod.Text = trialText
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Alerts are off so Excel deletes the scratch sheet without a confirmation
                    ' prompt.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(startYearName).delete
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

        Catch ex As Exception
        End Try

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' The help file is picked by edition flag, checking TCAAT_Pro first, then GSTCAAT,
            ' else the default; all three open the same topic.
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "RepeatedTransactions.html")
            ElseIf GSTCAAT_SelectState = True Then
                Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "RepeatedTransactions.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "RepeatedTransactions.html")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' Shown modally, so this form waits until the tip dialog closes.
        Dim TipOftheday As New Frm_TCAAT_TipOftheDay
        TipOftheday.ShowDialog()
    End Sub


End Class
