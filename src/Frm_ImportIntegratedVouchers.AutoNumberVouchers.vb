' Works out voucher numbers for the active worksheet and writes them into it.
' CheckVchNumTransNumValid reads the VchNumber and Trans Id columns through the ACE OLE DB
' provider and fills vchNo and TransId. CheckAvailableVoucherTypesAndGetLastVchNumber builds
' Vchsdt with one row per distinct VchType and asks the local Tally ODBC driver for each type's
' last number. AutoNumberVouchers uses Vchsdt and vchNo, so both of those methods must run first.
' It then writes a number into each data row and saves the workbook.
Imports System.Math
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Management
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Tools.Excel
Imports WINCER_GRD
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.ComTypes

Partial Public Class Frm_ImportIntegratedVouchers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when either column has at least one non-null value. The two availability flags
    ''' are only ever set to True here, never reset. Any exception, such as a missing column, shows
    ''' a message and returns False.
    ''' </summary>
    Protected Function CheckVchNumTransNumValid() As Boolean
        Dim addressNoPresentOrNot As Boolean
        Try
            vchNo = New DataTable
            TransId = New DataTable
            addressNoPresentOrNot = False
            Dim VchNodatset As New DataSet
            Dim TransnoDataset As New DataSet
            Dim strActiveSheetName As String = Nothing
            strActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The ACE provider addresses a worksheet as a table named after the sheet with a
            ' trailing "$".
            gReFirstFld = strActiveSheetName & "$"
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim myOleDbCommand As OleDbCommand = Nothing
            Dim ds As New DataSet
            Dim myOleDbConnection As OleDbConnection
            Dim myOleDbDataAdapter As OleDbDataAdapter = Nothing
            Dim myOleDbParameter() As OleDbParameter = Nothing
            Dim myMessageBox As DialogResult
            ' HDR=YES makes row 1 the column names, so [VchNumber] and [Trans Id] refer to header
            ' cells. Data is read from the workbook file at its FullName path, not from the live
            ' Excel objects.
            myOleDbConnection = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";" & "Extended Properties=""Excel 12.0;HDR=YES;""")
            myOleDbConnection.Open()
            Try
                gREQryStr = "SELECT [VchNumber] " & " FROM [" & gReFirstFld & "] where [VchNumber] is not null"
                myOleDbCommand = New OleDbCommand(gREQryStr, myOleDbConnection)
                myOleDbCommand.CommandTimeout = 300
                AssignParameters(myOleDbCommand, myOleDbParameter)
                myOleDbDataAdapter = New OleDbDataAdapter(myOleDbCommand)
                myOleDbDataAdapter.Fill(VchNodatset)
                myOleDbCommand.Cancel()
                gREQryStr = "SELECT [Trans Id] " & " FROM [" & gReFirstFld & "] where [Trans Id] is not null"
                myOleDbCommand = New OleDbCommand(gREQryStr, myOleDbConnection)
                myOleDbCommand.CommandTimeout = 300
                AssignParameters(myOleDbCommand, myOleDbParameter)
                myOleDbDataAdapter = New OleDbDataAdapter(myOleDbCommand)
                myOleDbDataAdapter.Fill(TransnoDataset)
                myOleDbCommand.Cancel()
            Finally
                ' The connection is closed even when a query fails. The exception then reaches the
                ' outer Catch, so the function returns False.
                myOleDbConnection.Close()
            End Try
            vchNo = VchNodatset.Tables(0)
            TransId = TransnoDataset.Tables(0)
            If TransId.Rows.Count > 0 Then
                transAvailable = True
            End If
            If vchNo.Rows.Count > 0 Then
                vchNumberAvailable = True
            End If
            If TransId.Rows.Count > 0 Or vchNo.Rows.Count > 0 Then
                addressNoPresentOrNot = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "DORVOZO-Soft")
        End Try
        Return addressNoPresentOrNot
    End Function

    ''' <summary>
    ''' Leaves Vchsdt with column 0 holding VoucherType and column 1 holding LastNumber.
    ''' AutoNumberVouchers relies on these column positions.
    ''' </summary>
    Protected Sub CheckAvailableVoucherTypesAndGetLastVchNumber()
        Try
            Dim ds4 As New DataSet
            Dim strActiveSheetName As String = Nothing
            strActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            gReFirstFld = strActiveSheetName & "$"
            gREQryStr = "SELECT Distinct [VchType] as VoucherType FROM [" & gReFirstFld & "] Group By [VchType]"
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ds4 = FillDataset(gREQryStr, CommandType.Text, Nothing)
            Vchsdt = ds4.Tables(0)
            Vchsdt.Columns.Add("LastNumber")
            For k As Integer = 0 To Vchsdt.Rows.Count - 1
                Dim Vouchers As String = Nothing
                Vouchers = Vchsdt.Rows(k).Item(0).ToString
                Dim MyOdbcConnection As OdbcConnection = Nothing
                Dim TableList As New List(Of String)
                ' The DSN is chosen by process bitness: a pointer size of 4 means a 32-bit
                ' process, 8 means 64-bit.
                If IntPtr.Size = 4 Then
                    MyOdbcConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    MyOdbcConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
                ' A failed lookup for one type is swallowed and leaves its LastNumber empty.
                ' AutoNumberVouchers then starts that type at 1.
                Try
                    ' Single quotes in the type name are doubled so the name stays inside the
                    ' string literal.
                    Dim ODBCquery As String = "Select $LastNumber from VoucherType where $Name = '" & Vouchers.Replace("'", "''") & "'"
                    Dim MyOdbcCommand As New OdbcCommand(ODBCquery)
                    MyOdbcConnection.Open()
                    MyOdbcCommand.Connection = MyOdbcConnection
                    Dim myReader As OdbcDataReader = MyOdbcCommand.ExecuteReader()
                    ' If several rows come back, the last one read wins.
                    While myReader.Read()
                        Vchsdt.Rows(k).Item(1) = myReader(0).ToString
                    End While
                    myReader.Close()
                Catch ex As Exception

                Finally
                    If MyOdbcConnection IsNot Nothing Then MyOdbcConnection.Dispose()
                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub

    Protected Sub AutoNumberVouchers()
        Try

            Try
                Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Activate()
            Catch ex As Exception
            End Try

            ' These columns are added to the Vchsdt built by the previous method. Running this
            ' twice on the same table throws on the duplicate column name, and the error is shown
            ' by the outer Catch.
            Vchsdt.Columns.Add("nextstring")
            Vchsdt.Columns.Add("nextNumber")

            Dim result As New StringBuilder
            Dim resultString As New StringBuilder
            Dim count As Integer
            count = 1
            For i As Integer = 0 To Vchsdt.Rows.Count - 1
                result = New StringBuilder
                resultString = New StringBuilder
                Dim vn As String = Vchsdt.Rows(i)(1).ToString()
                Try
                    ' Splits LastNumber into digits and prefix characters, and drops anything else
                    ' such as spaces. For example, "INV/12" gives prefix "INV/" and number 12, so
                    ' the next number is 13. Digits are joined wherever they appear, so "A1B2"
                    ' gives prefix "AB" and number 12.
                    For Each c As Char In vn
                        If Char.IsNumber(c) Then
                            result.Append(c)
                        ElseIf Char.IsLetter(c) Or Regex.IsMatch(c, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                            resultString.Append(c)
                        End If
                    Next
                Catch ex As Exception
                End Try
                Try
                    ' An empty digit string, or one too large for Integer, makes CInt throw, so
                    ' numbering restarts at 1.
                    count = CInt(result.ToString) + 1
                Catch ex As Exception
                    count = 1
                End Try
                Try
                    Vchsdt.Rows(i)(2) = resultString.ToString
                Catch ex As Exception
                    Vchsdt.Rows(i)(2) = ""
                End Try
                Vchsdt.Rows(i)(3) = count
            Next

            Dim Vchcolumn As String = Nothing
            Dim nextVchcolumn As String = Nothing
            Dim dateCol As String = Nothing

            Dim formColumnCount As Integer = 1
            Dim vchtypeColumn As Integer = 0
            Dim vchnumberColumn As Integer = 0
            Dim DateColumn As Integer = 0
            Try
                ' Searches header row 1 for a whole-cell, case-insensitive match. If the header is
                ' absent its column stays 0, and Cells(j, 0) later throws, ending the run before
                ' the save.
                With Globals.ThisAddIn.Application.ActiveSheet.Range("1:1")
                    Dim vchTypeCell As Microsoft.Office.Interop.Excel.Range = .Find(What:="VchType", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, MatchCase:=False, SearchFormat:=False)
                    If vchTypeCell IsNot Nothing Then
                        vchtypeColumn = vchTypeCell.Column
                    End If
                End With
            Catch ex As Exception
            End Try
            Try
                With Globals.ThisAddIn.Application.ActiveSheet.Range("1:1")
                    Dim vchNumberCell As Microsoft.Office.Interop.Excel.Range = .Find(What:="VchNumber", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, MatchCase:=False, SearchFormat:=False)
                    If vchNumberCell IsNot Nothing Then
                        vchnumberColumn = vchNumberCell.Column
                    End If
                End With
            Catch ex As Exception
            End Try

            Try
                With Globals.ThisAddIn.Application.ActiveSheet.Range("1:1")
                    Dim dateCell As Microsoft.Office.Interop.Excel.Range = .Find(What:="Date", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, MatchCase:=False, SearchFormat:=False)
                    If dateCell IsNot Nothing Then
                        DateColumn = dateCell.Column
                    End If
                End With
            Catch ex As Exception
            End Try

            Dim vchDatescolumn As Integer = 0

            ' UsedRange counts the header row but vchNo does not. For example, a header with 9
            ' data rows and 9 filled VchNumber cells gives 9 < 10, so column 1 becomes the
            ' grouping key.
            If vchNo.Rows.Count = 0 Or vchNo.Rows.Count < Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count Then
                vchDatescolumn = 1
            Else
                vchDatescolumn = vchnumberColumn
            End If
            ' The loop starts at row 2, just below the header, and uses the UsedRange row count as
            ' the last sheet row.
            For j As Object = 2 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim found As Integer = -1
                ' Finds the Vchsdt row for this row's VchType. If nothing matches, found stays -1,
                ' and Rows(-1) throws into the outer Catch, so the workbook is not saved.
                For xx As Integer = 0 To Vchsdt.Rows.Count
                    If xx = Vchsdt.Rows.Count Then
                        Exit For
                    End If
                    If found > -1 Then
                        Exit For
                    End If
                    Dim str As String = Vchsdt.Rows(xx).Item(0).ToString
                    If str = Globals.ThisAddIn.Application.ActiveSheet.Cells(j, vchtypeColumn).Value Then
                        found = xx
                    End If
                Next
                Vchcolumn = Globals.ThisAddIn.Application.ActiveSheet.Cells(j, vchtypeColumn).Value
                nextVchcolumn = Globals.ThisAddIn.Application.ActiveSheet.Cells(j + 1, vchtypeColumn).Value
                ' The current number is reused without incrementing only when the next row has the
                ' same type, the same key value and the same Date. Those rows therefore share one
                ' voucher number. For example, if rows 2 and 3 match and row 4 differs, rows 2 and
                ' 3 both get "INV/13" and the counter moves to 14.
                If Vchcolumn = nextVchcolumn Then
                    ' Both key cells are converted to Integer, so a non-numeric value here throws
                    ' and ends the run.
                    Dim forDate1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.Cells(j, vchDatescolumn).Value
                    Dim forDate2 As Integer = Globals.ThisAddIn.Application.ActiveSheet.Cells(j + 1, vchDatescolumn).Value
                    If forDate1 = forDate2 Then
                        Dim date1 As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(j, DateColumn).Value
                        Dim date2 As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(j + 1, DateColumn).Value
                        If date1 = date2 Then
                            ' No increment here, so the following row receives the same number.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(j, vchnumberColumn).Value = Vchsdt.Rows(found).Item(2).ToString & Vchsdt.Rows(found).Item(3).ToString
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(j, vchnumberColumn).Value = Vchsdt.Rows(found).Item(2).ToString & Vchsdt.Rows(found).Item(3).ToString
                            Vchsdt.Rows(found).Item(3) = CInt(Vchsdt.Rows(found).Item(3).ToString) + 1
                        End If
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(j, vchnumberColumn).Value = Vchsdt.Rows(found).Item(2).ToString & Vchsdt.Rows(found).Item(3).ToString
                        Vchsdt.Rows(found).Item(3) = CInt(Vchsdt.Rows(found).Item(3).ToString) + 1
                    End If
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(j, vchnumberColumn).Value = Vchsdt.Rows(found).Item(2).ToString & Vchsdt.Rows(found).Item(3).ToString
                    Vchsdt.Rows(found).Item(3) = CInt(Vchsdt.Rows(found).Item(3).ToString) + 1
                End If
            Next
            ' This save is reached only if every row was numbered without an exception.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "DORVOZO-Soft")
        End Try
    End Sub

    ''' <summary>
    ''' Only hides the new-workbook inputs. Unchecking this option does not show them again here.
    ''' </summary>
    Private Sub rb_Activeworkbook_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Activeworkbook.CheckedChanged
        If rb_Activeworkbook.Checked = True Then
            txt_folderNewWb.Visible = False
            btn_BrowseForNewWB.Visible = False
            lbl_fileNAme.Visible = False
            txt_FileName.Visible = False
        End If
    End Sub
End Class
