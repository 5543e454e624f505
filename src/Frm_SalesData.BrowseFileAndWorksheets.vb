' Lets the user pick an Excel workbook, lists its worksheets, and copies the result of an SQL
' query over the active workbook into a new sheet. The browse button closes the previously chosen
' workbook and shows the file dialog. The FileOk handler opens the chosen file and fills
' cb_worksheets. Picking a worksheet activates it before further processing. ExtractFields sends
' its SQL through GetContentFromDB123Jet, appends a sheet, fills it with AddToNewSheet, formats it
' and saves. The steps share state through the text box and fields such as copySheetName,
' CheckReturnvalue and DeletedShtName.
Imports ADODB
Imports System.Reflection
Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    'TO get the file Name

    Protected Function ExtractFields(ByVal res As String) As String
        ' res is the SQL text, and it is returned unchanged; every exception inside is swallowed,
        ' so the caller gets no sign of failure.
        Try

            Dim mWb As String
            mWb = Nothing
            mWb = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ' The query reads the workbook file at its full path through the OLE DB provider, so
            ' it sees the file as saved on disk, not unsaved edits in the open window.
            Dim rs As Recordset = GetContentFromDB123Jet(mWb, res)

            ' BOF and EOF both true means the query returned no rows; if the recordset never
            ' opened, reading BOF raises an error that the outer Catch swallows.
            If (((rs.BOF) And (rs.EOF))) Then
                MessageBox.Show("No Records met the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                rs.Close()
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Passing the last worksheet as the After argument appends the new sheet at the
                ' end, and Excel makes it the active sheet, which every later ActiveSheet call
                ' relies on.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), Missing.Value, Missing.Value)
                ' If CheckReturnvalue is neither value, copySheetName keeps whatever it held
                ' before.
                If (CheckReturnvalue = "sales") Then
                    copySheetName = ListOfSheetNames("Sales_C")
                ElseIf (CheckReturnvalue = "purchasereturn") Then
                    copySheetName = ListOfSheetNames("PurchaseReturn_C")
                End If
                ' The looked-up name is itself used as a second key into ListOfSheetNames.
                Dim OriginalSheetName As String = ListOfSheetNames(copySheetName)
                Dim TempSheetName As String
                TempSheetName = Nothing
                Try
                    ' Renaming fails when the name is invalid or already used by another sheet;
                    ' the fallback tries the "ExtFlds" name, and if that fails too the sheet keeps
                    ' Excel's default name.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = copySheetName
                        TempSheetName = OriginalSheetName
                    Catch ex As Exception
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("ExtFlds")
                        Catch
                        End Try
                        TempSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End Try
                    ' Fills the newly added active sheet; an error here is swallowed so the
                    ' recordset is still closed below.
                    AddToNewSheet(rs)
                Catch ex As Exception
                End Try
                rs.Close()
                ' Records the name the new sheet actually ended up with, whichever rename
                ' succeeded.
                DeletedShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes row 1, keeping the header row
                ' visible while scrolling; A1 is then reselected.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Saving writes the new sheet into the file, so later queries through the provider
                ' can see it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            End If
        Catch ex As Exception
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Opens a read-only keyset recordset through the ACE OLE DB provider; HDR=YES makes the first
    ''' row of each sheet supply column names. Errors show PRISAREX_Err_Msg and the recordset is
    ''' returned anyway, possibly unopened.
    ''' </summary>
    Public Shared Function GetContentFromDB123Jet(ByVal strFileName As String, ByVal strSQLStatement As String) As ADODB.Recordset
        'Create new Connection object
        Dim rs As Recordset = New Recordset()
        Dim cn As Connection = New Connection()
        ' In VB a String compared with Nothing also matches "", so an empty path also falls back
        ' to the active workbook.
        If strFileName = Nothing Then
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            strFileName = s
        End If

        Try
            Dim strOLEDBProvider As String
            Dim strSQL As String
            'Create new Recordset
            strOLEDBProvider = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Data Source=" & strFileName & ";" & "Extended Properties=""Excel 12.0 Xml;HDR=YES"""
            strSQL = strSQLStatement

            rs = New Recordset()
            Try
                cn.ConnectionString = strOLEDBProvider
                cn.Mode = ConnectModeEnum.adModeRead
                cn.Open()

                Try
                    ' The recordset is given the connection string rather than cn, so it opens its
                    ' own connection and closing cn below does not close it.
                    rs.Open(strSQL, strOLEDBProvider, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Catch
                    MessageBox.Show(PRISAREX_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Catch ex As Exception
                MessageBox.Show(PRISAREX_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            cn.Close()

        Catch ex As Exception
            MessageBox.Show(PRISAREX_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
        Return rs
    End Function

    'fill the data in Excel-Field List
    Public Shared Function AddToNewSheet(ByVal recordset As Object) As Object
        ' Writes the field names into row 1 (fields are zero-based, hence i - 1), then pastes all
        ' rows from A2 down with CopyFromRecordset; the return value is always 0.
        Try

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Dim columnCount As Integer = recordset.Fields.Count
            For i = 1 To columnCount
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = recordset.Fields(i - 1).Name
            Next

            ' The major version is the text before the first dot, e.g. "16.0": InStr gives 3, Mid
            ' takes "16", Val gives 16 > 8, so rows are copied. A version without a dot makes Mid
            ' fail and the Catch skips the copy.
            If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                'Put data in Excel - Version of Excel > 8
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).CopyFromRecordset(recordset)
            End If

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
        Catch ex As Exception
        End Try
        Return 0
    End Function


    Private Sub btn_BrowsePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_BrowsePath.Click
        ' Closes the workbook named in the text box with alerts off so no prompt appears; if it is
        ' not open or the box is empty, the lookup throws and is ignored.
        Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Workbooks(System.IO.Path.GetFileName(txt_BrowsePath.Text)).Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
            End Try
            ' Clearing FileName stops the dialog preselecting the previous choice; the FileOk
            ' handler does the loading.
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "Excel Files (*.xlsx)|*.xlsx|All files (*.*)|*.*"
            Call OpenFileDialog1.ShowDialog()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' Stores the chosen path, extension and directory in shared fields, opens the file, and
        ' lists its worksheets. An open failure clears the text box and rethrows to the outer
        ' Catch, which restores ScreenUpdating and shows the message.
        Try
            Dim backupWbName As String
            Try
                backupWbName = Nothing
                backupWbName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception
            End Try
            txt_BrowsePath.Text = Me.OpenFileDialog1.FileName
            Extension = System.IO.Path.GetExtension(txt_BrowsePath.Text)
            dirName = System.IO.Path.GetDirectoryName(txt_BrowsePath.Text)
            NewFileName = txt_BrowsePath.Text
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                Globals.ThisAddIn.Application.Workbooks.Open(txt_BrowsePath.Text)
            Catch ex As Exception
                txt_BrowsePath.Text = ""
                Throw
            End Try
            Try
                cb_worksheets.Items.Clear()
                For Each sh In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                    cb_worksheets.Items.Add(sh.Name)
                Next
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' Brings the form back in front after Excel has opened the workbook.
            Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub cb_worksheets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_worksheets.SelectedIndexChanged
        ' Activates the chosen worksheet first, then calls ConvertTextFieldToNumeric and
        ' loadcolumndetails in that order; errors, including no selection, are swallowed.
        Try
            Globals.ThisAddIn.Application.Worksheets(cb_worksheets.SelectedItem.ToString()).Activate
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ConvertTextFieldToNumeric()
            loadcolumndetails()
        Catch ex As Exception
        End Try
    End Sub


    Protected Sub LoadGSTSalesDetails()
        ' Clearing first keeps repeated calls from duplicating entries; items follow the index
        ' order of gCFOrderFields.
        Try
            cb_GSTSales.Items.Clear()
            For l As Integer = 0 To gCFOrderFields.Count - 1
                cb_GSTSales.Items.Add(gCFOrderFields(l).ToString)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
