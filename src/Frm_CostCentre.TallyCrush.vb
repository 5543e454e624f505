' Reads the company's starting period over ODBC and shows it in Txt_StartingPeriod, with helpers
' for month names, XML rewriting and COM release. TallyCrush opens an ADODB connection whose data
' source depends on process bitness, queries StatCompanyOperations, and loads the recordset into a
' new worksheet through a QueryTable. It then transposes that sheet so the value lands in B1,
' copies B1 through the clipboard into the text box, and deletes the sheet. It also sets
' CrushTally to "No" when the query succeeds and "Yes" when it fails.
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub TallyCrush()

        ' The Finally block restores both settings on every exit, including each Exit Sub.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' These are declared outside the Try and late-bound so the Finally block can close
        ' whichever COM objects were opened.
        Dim ODBCConnection As Object = Nothing
        Dim ODBCRecordSet As Object = Nothing
        Try
            Dim select_field As String = Nothing
            Dim tableName As String = Nothing

            ' The "$" prefix survives into the sheet header and is stripped at the Replace step
            ' below.
            select_field = "$StartingFrom as [Starting From]"
            tableName = "StatCompanyOperations"

            GlobalVariable1.STartProgressBar()


            Dim MyQueryTable As Excel.QueryTable



            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name matches the process bitness.
                If IntPtr.Size = 4 Then
                    ODBCConnection = CreateObject("ADODB.Connection")
                    ODBCConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ODBCConnection = CreateObject("ADODB.Connection")
                    ODBCConnection.Open("DSN=TallyODBC64_9000;")
                End If


            Catch ex As Exception
                ' A connection failure ends quietly with no message to the user.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try


            ' The loop runs once; Exit Sub in its Catch leaves the whole method.
            For index = 1 To 1
                Try
                    ODBCRecordSet = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient; the Open arguments 1 and 3 are adOpenKeyset and
                    ' adLockOptimistic.
                    ODBCRecordSet.CursorLocation = 3

                    ODBCRecordSet.Open("Select " & select_field & " from  " & tableName & " ", ODBCConnection, 1, 3)

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try


                    CrushTally = "No"

                Catch ex As Exception
                    ' Any query failure is reported to the user as the company not being open.
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    CrushTally = "Yes"
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            Next
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try


            ' The added sheet becomes active. If "StartYear" is already taken, the rename fails
            ' and the current millisecond is appended, e.g. "StartYear_457".
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond

            End Try
            ' This reference lets the sheet be deleted at the end whatever the active sheet is by
            ' then.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet


            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound to the open recordset with A1 of the new sheet as its
            ' destination. Refresh copies the rows into cells, so the connection can be closed
            ' right after.
            MyQueryTable = CType(Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ODBCRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Excel.QueryTable)
            GlobalVariable1.cDs = New Data.DataSet

            MyQueryTable.Refresh()
            ODBCConnection.Close()
            ODBCConnection = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' This strips "$" from each header cell from A1 to the last contiguous column; A1
                ' is then overwritten with the alias text.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' This is the first row below the data. For a header plus one value the used range
                ' has 2 rows, so lastRow1 = 3.
                Dim lastRow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' This selects the whole contiguous block from A1 and pastes it transposed at row
                ' lastRow1. Headers become column A and values column B, e.g. A3 holds "Starting
                ' From" and B3 holds the value.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastRow1).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Rows are deleted bottom-up so earlier deletions don't shift rows still to be
                ' removed. Deleting rows 2 then 1 moves the transposed row 3 up to row 1.
                For i = lastRow1 - 1 To 1 Step -1

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()

                Next

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' This freezes column A, which holds the field names after the transpose.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' After the transpose, B1 holds the first Starting From value; it reaches the text
                ' box through the clipboard.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    ' If the clipboard read fails, Txt_StartingPeriod keeps its previous text.
                    Dim clipboardText As String = Clipboard.GetText
                    Txt_StartingPeriod.Text = clipboardText
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False


                Try
                    ' This first deletes the sheet by name through the workbook, then falls back
                    ' to the held reference. DisplayAlerts is False, so no confirmation prompt
                    ' appears.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure during reshaping ends the progress bar without a message; the text box
                ' may be left unchanged.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch exParent As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(exParent.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' State 0 is adStateClosed, so only objects still open are closed. The connection is
            ' already Nothing after a successful Refresh.
            If ODBCRecordSet IsNot Nothing AndAlso ODBCRecordSet.State <> 0 Then ODBCRecordSet.Close()
            If ODBCConnection IsNot Nothing AndAlso ODBCConnection.State <> 0 Then ODBCConnection.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
    ''' <summary>
    ''' Only exact two-digit, zero-padded strings map to a month, e.g. "03" gives "Mar". Input such
    ''' as "3" or "13" comes back unchanged, and Nothing returns Nothing.
    ''' </summary>
    Private Function getMonthName(Num As String) As String

        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If


        Catch ex As Exception

        End Try

        Return Num
    End Function


    ''' <summary>
    ''' A failed delete is ignored; any later failure, such as the write, goes back to the caller.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)

        Try
            Try
                ' This removes any previous output first so the file is fully rewritten at a fixed
                ' path under pfFolderPath.
                If IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then

                    IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End If
            Catch ex As Exception

            End Try
            ' vbCrLf is listed first so a CRLF pair counts as one break rather than two.
            Dim Lines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim Lis As List(Of String) = New List(Of String)(Lines)


            ' The list is walked backwards so RemoveAt doesn't skip the element after a removed
            ' one.
            For index = Lis.Count - 1 To 0 Step -1

                ' The whole line is dropped when it contains either tag. For example,
                ' "<UDF:X>1</UDF:X>" is removed, along with any other text on that line.
                If Lis(index).Contains("<UDF:") Or Lis(index).Contains("</UDF:") Then

                    Lis.RemoveAt(index)


                End If

            Next


            IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", Lis)


        Catch ex As Exception
            ' The bare Throw rethrows with the original stack trace.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Setting obj to Nothing changes only this ByVal parameter; the caller's variable still holds
    ''' its reference. GC.Collect runs whether or not the release succeeded.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Try
                Runtime.InteropServices.Marshal.ReleaseComObject(obj)
                obj = Nothing
            Catch ex As Exception
                obj = Nothing
            End Try
        Finally
            GC.Collect()
        End Try

    End Sub

End Class
