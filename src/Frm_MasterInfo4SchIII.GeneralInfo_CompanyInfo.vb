' Pulls company master fields for the selected Tally company over an ODBC connection and lays them
' out as a labelled, transposed sheet in the active Excel workbook. The method opens the
' connection, queries the Company table into an ADO recordset, and records the run through the
' shared activity-log fields and TCAAT_AddTo_Table. It then binds the recordset to a QueryTable on
' a new sheet. The header and transpose steps depend on the field list keeping the same order as
' the label cells written later. A failure while connecting or querying ends the progress display
' and shows a message instead of building the sheet.
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows
Imports Microsoft.Office.Interop
Imports WINCER_GRD

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    Public Sub GeneralInfo_CompanyInfo()
        Dim MyConnection As Object = Nothing
        Try
            Dim custstr As String
            Dim QryTbl As Excel.QueryTable
            Dim Data_Set As Object = Nothing
            Dim StrTmp As String
            Dim i As Integer
            ' The 23 fields match the 23 header labels written into row 1 below, one to one and by
            ' position. Adding, removing or reordering a field means changing those labels and the
            ' row ranges that are right-aligned after the transpose.
            custstr = "$StartingFrom,$BooksFrom,$VatApplDate,$CompositeApplicableDate,$VATRegDate,$STRegDate,$CSTApplDate,$GSTApplicableDate,$AuditedUpto,$Name,$BasicCompanyFormalName,$Address,$EMail,$StateName,$PINCode,$PhoneNumber,$TANumber,$CountryName,$STOrgType,$ConnectName,$CompanyContactPerson,$CompanyContactNumber,$MobileNumbers"
            WINCER_PF.processThread.Show("Loading Company Info Results...Please Wait")
            Try
                ' gReSecFld keeps the field list so it can later be copied into ALgReSecFld for
                ' the activity log.
                gReSecFld = custstr
            Catch ex As Exception
            End Try
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the host process. Any failure to open is swallowed here and only
                ' surfaces when the recordset open below fails.
                If IntPtr.Size = 4 Then
                    MyConnection = CreateObject("ADODB.Connection")
                    MyConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    MyConnection = CreateObject("ADODB.Connection")
                    MyConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
            End Try

            StrTmp = Nothing
            ' Comparing a String to Nothing with = is also true for an empty string. In that case
            ' StrTmp stays Nothing, the query gets no where clause, and every company is returned.
            If Tally_SelCompany = Nothing Then
            Else
                ' The name is matched with spaces and dots stripped and single quotes doubled for
                ' the SQL literal. For example, "O'Neil Co." becomes where $Name='O''NeilCo'.
                StrTmp = Tally_SelCompany.Replace(" ", "")
                StrTmp = StrTmp.Replace(".", "")
                StrTmp = StrTmp.Replace("'", "''")
                StrTmp = "where $Name='" & StrTmp & "'"
            End If
            i = 1
            Try
                Data_Set = CreateObject("ADODB.Recordset")
                Data_Set.CursorLocation = 3

#Disable Warning JAB001 ' JAB001: Slow cursor or lock type used with non-forward-only cursor 'Data_Set'.
                ' Any failure here, including a connection that never opened above, lands in the
                ' catch below and is reported as Tally not being open.
                Data_Set.Open("Select " & custstr & " from  Company " & StrTmp & "", MyConnection, 1, 3)
#Enable Warning JAB001 ' JAB001: Slow cursor or lock type used with non-forward-only cursor 'Data_Set'.

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                Try
                    HttpReplace()
                Catch ex1 As Exception
                End Try
                ' Each object is closed in its own Try block because either one may be Nothing or
                ' never opened at this point.
                Try
                    MyConnection.Close()
                Catch ex1 As Exception
                End Try
                MyConnection = Nothing
                Try
                    Data_Set.Close()
                Catch ex1 As Exception
                End Try
                Data_Set = Nothing
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End Try

            GFName = "GeneralInfo_CompanyInfo"
            Try
                GetCompanyName()
            Catch ex As Exception
            End Try
            ' These shared ALg fields, along with the active workbook, sheet and path captured
            ' next, must all be set before TCAAT_AddTo_Table(1) runs.
            ALgReActualFuncName = "GeneralInfo_CompanyInfo"
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            Try
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception
            End Try
            Try
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
            End Try
            Try
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try
            TCAAT_AddTo_Table(1)

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference in this
            ' method relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.name = "CompanyInfo"
            Catch ex As Exception
                ' Renaming throws when a sheet called CompanyInfo already exists, so a millisecond
                ' suffix from 0 to 999 is appended instead, for example CompanyInfo_417.
                Globals.ThisAddIn.Application.ActiveSheet.name = "CompanyInfo" & "_" & Now.Millisecond
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable is bound to the open recordset at A1. Refresh writes the field names
            ' as row 1 and one row per company below them, after which the connection is closed.
            QryTbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Data_Set, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            QryTbl.Refresh()
            MyConnection.Close()
            MyConnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                ' Row 1 arrives as the raw field names with their leading $, which is stripped
                ' here before the readable labels overwrite the same cells.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:= _
                    Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:= _
                    False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Books From"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "VAT Applicable Date"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Composite Applicable Date"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "VAT Register Date"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "ST Register Date"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "CST Register Date"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "GST Applicable From"
                Globals.ThisAddIn.Application.Cells(1, 9).value = "Audited Upto"
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 11).value = "Company Name"
                Globals.ThisAddIn.Application.Cells(1, 12).value = "Address"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "Email"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "State"
                Globals.ThisAddIn.Application.Cells(1, 15).value = "PIN"
                Globals.ThisAddIn.Application.Cells(1, 16).value = "Phone No"
                Globals.ThisAddIn.Application.Cells(1, 17).value = "TAN"
                Globals.ThisAddIn.Application.Cells(1, 18).value = "Country Name"
                Globals.ThisAddIn.Application.Cells(1, 19).value = "Type Of Entity"
                Globals.ThisAddIn.Application.Cells(1, 20).value = "Connect Name"
                Globals.ThisAddIn.Application.Cells(1, 21).value = "Contact Person"
                Globals.ThisAddIn.Application.Cells(1, 22).value = "Contact Number"
                Globals.ThisAddIn.Application.Cells(1, 23).value = "Mobile Numbers"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' K is the first empty row below the data. With one company the used range is 2
                ' rows, so K is 3.
                Dim K As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & K & "").Select
                ' The block from A1 to its last row and column is pasted transposed at row K.
                ' Labels end up in column A and each company becomes its own column from B onward.
                ' With one company, 23 rows by 2 columns land at A3:B25.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                             Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                             SkipBlanks:=False, Transpose:=True)
                ' Deleting rows K-1 down to 1 removes the original horizontal block and shifts the
                ' transposed one up to row 1. Going bottom-up keeps each index pointing at an
                ' original row. In the example, rows 2 and then 1 are deleted, leaving A1:B23.
                For i = K - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                Try
                    ' After transposing, row n holds field n of custstr. These rows are the
                    ' nine date fields; the later ranges are State and Contact Person /
                    ' Contact Number.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B14").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B21:B22").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try

                ' Splitting after column 1 with no row split, then freezing, keeps the label
                ' column fixed while the company columns scroll horizontally.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Catch ex As Exception
            End Try
        Catch ex As Exception
            Try
                ' MyConnection may still be Nothing if the failure happened before the connection
                ' object was created, so it is checked before closing.
                If MyConnection IsNot Nothing Then MyConnection.Close()
            Catch ex1 As Exception
            End Try
            MyConnection = Nothing
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
