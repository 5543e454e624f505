' Shows the rows of an activity log table, read from an Access database over OLE DB, in a grid,
' and exports them into a new Excel worksheet through the host add-in's Application object. Form
' Load fills the grid through LoadResultsInformation, and the export reads its data back from that
' grid, so the export reflects whatever was loaded when the form opened. Two buttons delete every
' log row, and one of them also empties a per-user temporary folder. Excel's DisplayAlerts and
' ScreenUpdating are switched off during the export and switched back on when the form closes.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Public Class Frm_TCAAT_ActivitiesLog
#Region "Desc - ====================START OF CODES===================="
    Dim Com_Name As String = Nothing
    ''' <summary>
    ''' Set once in Form Load from s and not read again within this class.
    ''' </summary>
    Dim CurrentFilePath As String = Nothing
#End Region

#Region "Form Closed"

    ''' <summary>
    ''' The export turns alerts and screen updating off and closes the form before it finishes, so
    ''' restoring both flags here turns them back on however the form is closed.
    ''' </summary>
    Private Sub Frm_TCAAT_ActivitiesLog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

#End Region

#Region "Form Load"
    Private Sub Frm_TCAAT_ActivitiesLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Activities Log"
        Try
            ' Column 2 receives Qry_SOAP from LoadResultsInformation, so hiding it keeps that
            ' column out of view and out of the clipboard copy used by the export.
            DGVResults.Columns(2).Visible = False
            DGVResults.Rows.Clear()
            LoadResultsInformation()

            ' Column 3 receives TaskDate.
            DGVResults.Columns(3).DefaultCellStyle.Format = "dd'-'MMMM'-'yyyy"
        Catch ex As Exception

        End Try
        CurrentFilePath = s
        Try
            ' Brings the Excel window forward by its title; if no window matches, the exception is
            ' ignored, and Me.Activate then puts this form in front.
            AppActivate("Microsoft excel")
        Catch ex As System.Exception
        End Try
        Me.Activate()
    End Sub
#End Region

#Region "LoadResultsInformation()"
    ''' <summary>
    ''' Reads the log table newest first and adds one grid row per record. The seven values go in
    ''' the same order as the grid's columns 0 to 6, and the export depends on that order. Each
    ''' value is converted with ToString, so a database null becomes an empty string. On any error
    ''' the message goes to the console and the grid keeps whatever rows were added before the
    ''' failure.
    ''' </summary>
    Sub LoadResultsInformation()
        DGVResults.Rows.Clear()
        Dim TblNo As String = ""
        Dim CompanyName As String = ""
        Dim Qry_SOAP As String = ""
        Dim TaskDate As String = ""
        Dim WorkbookName As String = ""
        Dim WorksheetName As String = ""
        Dim FilePath As String = ""

        ' Sorting by TaskDate descending puts the latest activity in the first grid row.
        Dim Temp_strSqlQuery As String = "SELECT [TblNo],[CompanyName],[Qry_SOAP],[TaskDate],[WorkbookName],[WorksheetName],[FilePath] FROM [TCAAT_Act_Log] Order By [TaskDate] desc"
        Dim Temp_strActualSqlQuery As String
        Dim Temp_OleDbCommand As New OleDbCommand
        Dim Temp_OleDbDataReader As OleDbDataReader
        Dim Temp_OleDbConnection As OleDbConnection
        Temp_OleDbConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
        Try
            Temp_OleDbConnection.Open()
            Temp_strActualSqlQuery = Temp_strSqlQuery
            Temp_OleDbCommand = New OleDbCommand(Temp_strActualSqlQuery, Temp_OleDbConnection)
            Temp_OleDbDataReader = Temp_OleDbCommand.ExecuteReader()
            While Temp_OleDbDataReader.Read()
                TblNo = Temp_OleDbDataReader(0).ToString()
                CompanyName = Temp_OleDbDataReader(1).ToString()
                Qry_SOAP = Temp_OleDbDataReader(2).ToString()
                TaskDate = Temp_OleDbDataReader(3).ToString()
                WorkbookName = Temp_OleDbDataReader(4).ToString()
                WorksheetName = Temp_OleDbDataReader(5).ToString()
                FilePath = Temp_OleDbDataReader(6).ToString()

                Dim rowItems() As String = New String() {TblNo, CompanyName, Qry_SOAP, TaskDate, WorkbookName, WorksheetName, FilePath}
                DGVResults.Rows.Add(rowItems)
            End While
            Temp_OleDbDataReader.Close()
            Temp_OleDbCommand.Cancel()
            Temp_OleDbConnection.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a comma-separated field list into the group-by select text and appends it to the
    ''' shared gReGroupByQry. For example, "[A],[B]" loses its brackets, and each name adds
    ''' "name,Count(isnull([name])) as Cnt_name,". The trailing comma is then trimmed, leaving
    ''' "A,Count(isnull([A])) as Cnt_A,B,Count(isnull([B])) as Cnt_B".
    ''' </summary>
    Sub AddGroupByFieldsFromString(p1 As String)
        Dim wordArr As Array
        p1 = p1.Replace("[", "")
        p1 = p1.Replace("]", "")
        wordArr = p1.Split(",")
        For i = 0 To wordArr.Length - 1
            ' Comparing a string with Nothing treats Nothing as an empty string, so empty entries
            ' such as the middle one in "A,,B" are skipped.
            If wordArr.GetValue(i).ToString() <> Nothing Then
                ' The += keeps any text already in gReGroupByQry, so callers must reset it first
                ' if they want only this list.
                gReGroupByQry += wordArr.GetValue(i).ToString() + ",Count(isnull([" + wordArr.GetValue(i).ToString() + "])) as Cnt_" + wordArr.GetValue(i).ToString() + ","
            End If
        Next
        Try
            gReGroupBy = gReGroupBy.TrimEnd(CType(",", Char))
        Catch ex As System.Exception
        End Try

        Try
            gReGroupByQry = gReGroupByQry.TrimEnd(CType(",", Char))
        Catch ex As Exception
            gReGroupByQry = ""
        End Try

        If IsNothing(gReGroupBy) Then
            gReGroupBy = Nothing
        End If

        If IsNothing(gReGroupByQry) Then
            gReGroupBy = Nothing
        End If
    End Sub
#End Region

#Region "Btn_Cancel_Click"
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
#End Region

#Region "Btn_Help_Click"
    ''' <summary>
    ''' Picks the help file from three global selection flags, checked in this order, and falls back
    ''' to gReHelpFile. Every branch opens the same topic, and any error is ignored.
    ''' </summary>
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ActivitiesLog.html")
            ElseIf GSTCAAT_SelectState = True Then
                Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "ActivitiesLog.html")
            ElseIf TCAAT_Audit_SelectState = True Then
                Help.ShowHelp(Me, TCAATAudit_gReHelpFile, HelpNavigator.Topic, "ActivitiesLog.html")
            Else
                Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "ActivitiesLog.html")
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Btn_ClearRecords_Click"
    Private Sub Btn_ClearRecords_Click(sender As Object, e As EventArgs) Handles Btn_ClearRecords.Click
        ' Anything other than Yes leaves the table untouched.
        If Not MessageBox.Show("Do you want to Clear the Activites Log?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then Exit Sub

        ' Deletes every row of the log table, since there is no WHERE clause.
        Dim Temp_strSqlQuery As String = "Delete * FROM [TCAAT_Act_Log]"
        Dim Temp_strActualSqlQuery As String
        Dim Temp_OleDbCommand As New OleDbCommand
        Dim Temp_OleDbConnection As OleDbConnection
        Try
            Temp_OleDbConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Temp_OleDbConnection.Open()
            Temp_strActualSqlQuery = Temp_strSqlQuery
            Temp_OleDbCommand = New OleDbCommand(Temp_strActualSqlQuery, Temp_OleDbConnection)
            Temp_OleDbCommand.ExecuteNonQuery()
            Temp_OleDbCommand.Cancel()
            Temp_OleDbConnection.Close()
            MessageBox.Show("Activites Log Cleared Successfully", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Closing after the delete means the grid, which still shows the old rows, is not left
            ' on screen.
            Me.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
#End Region

#Region "Btn_ViewInExcel_Click"
    ''' <summary>
    ''' Adds a worksheet after the active one and puts the grid into it. The header row is written
    ''' first, then the data rows are pasted in from the clipboard starting at A2, and then the
    ''' sheet is formatted.
    ''' </summary>
    Private Sub Btn_ViewInExcel_Click(sender As Object, e As EventArgs) Handles Btn_ViewInExcel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' When the grid is empty no sheet is created; screen updating is turned back on here, and
        ' alerts are turned back on by the form's close handler.
        If DGVResults.RowCount = 0 Then
            EndProgressBar()
            MessageBox.Show("No Records Found.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        Dim xlBook As Object
        ' The second argument of Worksheets.Add is the After position, so the new sheet lands
        ' right after the active sheet and becomes the active sheet that all the later calls write
        ' to.
        xlBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

        Dim xlBookName As String = GFName
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Name = "Activities_Log"
        Catch ex As Exception
            ' Excel rejects a sheet name that is already in use, so a second export adds the
            ' current second, for example "Activities_Log_37".
            Globals.ThisAddIn.Application.ActiveSheet.Name = "Activities_Log" & "_" & Now.Second
        End Try

        Try
            Delimiters()
        Catch ex As Exception
        End Try

        Dim i As Integer
        For i = 0 To DGVResults.Columns.Count - 1
            ' Headers come from every grid column, hidden column 2 included; the lines after the
            ' alignment settings shift them to match the pasted data.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)).value = DGVResults.Columns(i).HeaderText.ToString
        Next

        Dim misValue As Object = System.Reflection.Missing.Value

        With Globals.ThisAddIn.Application.ActiveSheet
            .Range("A1", misValue).EntireRow.Font.Bold = True
        End With

        'Copy Entire Grid into Excel
        DGVResults.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DGVResults.SelectAll()
        ' GetClipboardContent returns only the selected visible cells as tab-separated rows,
        ' without header text because of the copy mode set above.
        Dim dataObject As String = DGVResults.GetClipboardContent().GetData(DataFormats.UnicodeText)
        Clipboard.SetText(dataObject, TextDataFormat.UnicodeText)
        With Globals.ThisAddIn.Application.ActiveSheet
            ' The target range starts at A2, below the headers, and ends at row RowCount + 1; for
            ' example, 10 grid rows end on row 11.
            .Range("A2:" & ConvertToLetter(DGVResults.ColumnCount) & (DGVResults.RowCount + 1), misValue).Select()
        End With
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.Paste()
        ' Clears the clipboard after the paste, so the grid text does not stay there.
        Clipboard.Clear()
        releaseObject1(xlBook)

        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        ' Selecting row 2 before setting FreezePanes freezes everything above it, which keeps the
        ' header row visible while scrolling.
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
            .Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        End With

        With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
            .EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        End With

        With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1)
            .EntireRow.font.bold = True
        End With

        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
        ' Caps each used column at width 80 and turns on wrapping for the capped ones, so long
        ' values such as file paths wrap rather than widen the sheet.
        For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
        Next

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Column C holds the pasted dates and is aligned right, while A and B are aligned
            ' left.
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            ' The hidden column is not in the copied text, so the dates land in column C. This
            ' header is set to match them, the later headers move one column left, and the last
            ' header cell is blanked.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Value = "Performed At"
            For c As Integer = 4 To DGVResults.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = DGVResults.Columns(c).HeaderText.ToString
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, DGVResults.Columns.Count).Value = ""
            Globals.ThisAddIn.Application.Cells(1, 1).select()
        Catch ex As Exception
        End Try
        ' Closing fires FormClosed, which restores the two Excel flags before the same assignments
        ' below run.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
#End Region

#Region "GetNewXML_File(XmlStr As String)"
    ''' <summary>
    ''' Deletes any existing test_Db.XML under pfFolderPath, then writes XmlStr there again without
    ''' the lines that open or close a UDF-prefixed element. Lines are split on CRLF, LF or CR. Any
    ''' failure is swallowed, and the file may then be missing.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As List(Of String) = New List(Of String)(lines)
            ' The loop walks backwards, so RemoveAt never shifts an index the loop has not reached
            ' yet.
            For I As Integer = list.Count - 1 To 0 Step -1
                If list.Item(I).Contains("<UDF:") Or
                     list.Item(I).Contains("</UDF:") Then
                    list.RemoveAt(I)
                End If
            Next I
            File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", list)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "releaseObject1(ByVal obj As Object)"
    ''' <summary>
    ''' Releases the runtime's reference to a COM object and forces a garbage collection. Any error
    ''' is swallowed, and the collection runs in both cases.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
#End Region

#Region "Btn_QuickTip_Click"
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Frm_QuickTip As New Frm_TCAAT_TipOftheDay
        Frm_QuickTip.ShowDialog()
    End Sub
#End Region

#Region "Btn_DeleteFiles_Click"
    ''' <summary>
    ''' After confirmation, deletes every row of the log table in the database file given in the
    ''' connection string below, then deletes the top-level files in the current user's
    ''' TemporaryFiles folder.
    ''' </summary>
    Private Sub Btn_DeleteFiles_Click(sender As Object, e As EventArgs) Handles Btn_DeleteFiles.Click
        If Not MessageBox.Show("Do you want to Delete the files from TemporaryFiles folder?", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then Exit Sub
        'Delete Previous Logs entries from DB
        Dim Temp_strSqlQuery As String = "Delete * FROM [TCAAT_Act_Log]"
        Dim Temp_strActualSqlQuery As String
        Dim Temp_OleDbCommand As New OleDbCommand
        Dim Temp_OleDbConnection As OleDbConnection
        Try
            Temp_OleDbConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;Jet OLEDB:Database Password=;")
            Temp_OleDbConnection.Open()
            Temp_strActualSqlQuery = Temp_strSqlQuery
            Temp_OleDbCommand = New OleDbCommand(Temp_strActualSqlQuery, Temp_OleDbConnection)
            Temp_OleDbCommand.ExecuteNonQuery()
            Temp_OleDbCommand.Cancel()
            Temp_OleDbConnection.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        'Code to Deleted files from Tempfiles folder 
        Dim dirpath As String = "C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\"
        Try
            ' If the folder does not exist, GetFiles throws and the outer Catch writes the message
            ' to the console; subfolders are not touched.
            Dim Files As String() = Directory.GetFiles(dirpath, "*.*", SearchOption.TopDirectoryOnly)
            For Each file In Files
                ' Each delete has its own Try, so a locked file is logged and the loop moves on to
                ' the rest.
                Try
                    IO.File.Delete(file)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            Next
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        'Code ends here 
        Me.Close()
        EndProgressBar()
        ' This message is shown even when some deletes above failed, because those failures are
        ' only written to the console.
        MessageBox.Show("All the files are deleted from TemporaryFiles folder.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
    End Sub
#End Region

End Class
