' Reads the name, parent group, address, tax registration and contact fields of the ledgers whose
' parent is Sundry Creditors from an ODBC data source through ADODB, and writes them to a new
' worksheet in the host Excel workbook through a QueryTable. Control runs in one pass: open a
' connection with a DSN chosen by process bitness, then open a client-side recordset with the
' query. Next it adds and names a sheet, binds the recordset to a QueryTable at A1 and refreshes
' it, closes the connection, and formats the sheet. If opening the connection or the recordset
' throws, a message is shown and the method returns before any sheet is added.
Imports System.Security.Cryptography
Imports System.Drawing
Imports WINCER_GRD
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''LEDGERS - ADDRESS BOOK(CREDITORS)
    Public Sub LM_AddressBook4Creditors()
        ' cn is the host Excel Application, and every sheet, cell and selection call below goes
        ' through it.
        Dim cn = Globals.ThisAddIn.Application
        ' Screen updating and alerts are switched off at entry so the many select and format steps
        ' do not redraw or prompt.
        cn.ScreenUpdating = False
        cn.DisplayAlerts = False
        Try
            Try
                Dim oField_LedgerNam As String = Nothing
                Dim My_Table_String_1 As String = Nothing
                Dim My_Condition_String_1 As String = Nothing

                Dim oquerytable1 As Excel.QueryTable

                ' Each $-prefixed source field gets a readable alias, and the order of this list
                ' fixes the column order that the headers written later rely on.
                oField_LedgerNam = "$Name As [LedgerName], $Parent As [Parent], $Address As [Address], $LedStateName As [StateName], $PinCode As [PinCode], $CountryName As [CountryName], $GSTRegistrationType As [GSTRegistrationType], $PartyGSTIN As [PartyGSTIN], $IncomeTaxNumber As [PANNumber], $LedgerContact As [ContactPerson], $LedgerPhone As [PhoneNumber], $LedgerMobile As [MobileNumber], $LedgerFax As [FaxNumber], $EMail As [EMailAddress], $EmailCC As [CC_To_IfAny], $Website As [WebSite]"
                My_Table_String_1 = "Ledger"
                ' The filter keeps only ledgers whose parent group text is exactly Sundry
                ' Creditors, with the literal wrapped in single quotes.
                My_Condition_String_1 =
                    "$Parent = '" & "Sundry Creditors" & "'"
                processThread.Show("Extracting Address Book Creditor Details...Please Wait")

                Dim dbconnection As Object = Nothing 'ADODB.Connection
                Dim odbrecordset As Object = Nothing 'ADODB.Recordset

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and ODBC drivers
                    ' are loaded per bitness, so each case opens the DSN built for it.
                    If (IntPtr.Size = 4) Then
                        dbconnection = CreateObject("ADODB.Connection")
                        dbconnection.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then
                        dbconnection = CreateObject("ADODB.Connection")
                        dbconnection.Open("DSN=TallyODBC64_9000;")
                    Else
                    End If

                Catch ex As Exception
                    ' When the connection fails, progress is ended and screen updating is restored
                    ' before the message and early return, so no sheet is created.
                    httpReplace()
                    EndProgressBar()
                    cn.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try

                Dim c As Integer = 1

                Try
                    odbrecordset = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is a client-side cursor, so the whole result set is held
                    ' locally for the QueryTable to read. The Open arguments 1 and 3 are a keyset
                    ' cursor with optimistic locking.
                    odbrecordset.CursorLocation = 3
                    ' The assembled text reads: Select <field list> From Ledger Where $Parent =
                    ' 'Sundry Creditors'.
                    odbrecordset.Open("Select " & oField_LedgerNam & " From " & My_Table_String_1 &
                                      " Where " & My_Condition_String_1 & "", dbconnection, 1, 3)

                    Try
                        httpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    httpReplace()
                    EndProgressBar()
                    cn.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try

                Try
                    httpReplace()
                Catch ex As Exception
                End Try
                gFName = "LM - AddrBookCreditors"

                ' Adding a sheet makes it the active sheet, so every ActiveSheet reference that
                ' follows targets the new sheet.
                cn.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming throws if a sheet of that name already exists. The fallback appends
                    ' the current second, for example Mst_LM_AddrBookCreditors_37.
                    cn.ActiveSheet.Name = "Mst_LM_AddrBookCreditors"
                Catch ex As Exception
                    cn.ActiveSheet.Name = "Mst_LM_AddrBookCreditors" & "_" & Now.Second
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                'create the querytable object and set its destination and data connection
                oquerytable1 = cn.Worksheets(cn.ActiveSheet.index).QueryTables.Add(Connection:=odbrecordset,
                                                                                   Destination:=cn.Worksheets(cn.ActiveSheet.index).Range("A1"))

                cDs = New DataSet()
                ' Refresh copies the recordset onto the sheet from A1, with field names in row 1
                ' and data from row 2. It has to run before the connection is closed just below.
                oquerytable1.Refresh()

                dbconnection.Close()
                dbconnection = Nothing

                Try
                    cn.DisplayAlerts = False
                    cn.Cells(1, 1).select
                    ' This selects from A1 rightward to the last contiguous filled cell, which is
                    ' the header row, so the Replace strips any "$" left in the header names.
                    Dim sellastcell As Object = cn.ActiveSheet.Range(cn.Selection, cn.Selection.End(Excel.XlDirection.xlToRight))
                    sellastcell.Select
                    cn.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' The headers are then written explicitly in the same order as the field list,
                    ' so columns 1 to 16 keep the aliased names whatever the import produced.
                    cn.Cells(1, 1).Value = "LedgerName"
                    cn.Cells(1, 2).Value = "Parent"
                    cn.Cells(1, 3).Value = "Address"
                    cn.Cells(1, 4).Value = "StateName"
                    cn.Cells(1, 5).Value = "PinCode"
                    cn.Cells(1, 6).Value = "CountryName"
                    cn.Cells(1, 7).Value = "GSTRegistrationType"
                    cn.Cells(1, 8).Value = "PartyGSTIN"
                    cn.Cells(1, 9).Value = "PANNumber"
                    cn.Cells(1, 10).Value = "ContactPerson"
                    cn.Cells(1, 11).Value = "PhoneNumber"
                    cn.Cells(1, 12).Value = "MobileNumber"
                    cn.Cells(1, 13).Value = "FaxNumber"
                    cn.Cells(1, 14).Value = "EMailAddress"
                    cn.Cells(1, 15).Value = "CC_To_IfAny"
                    cn.Cells(1, 16).Value = "WebSite"


                    cn.ActiveSheet.Tab.ColorIndex = 4
                    cn.ActiveSheet.columns.autofit()

                    '-------Freezing 1st Row-------
                    cn.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    cn.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    cn.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes everything above it,
                    ' which keeps the header row in view while scrolling.
                    cn.ActiveSheet.Rows(2).Select
                    cn.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    '-------Freezing 1st Row-------

                    cn.ActiveSheet.cells(1, 1).select
                    cn.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    cn.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter


                    cn.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    cn.ActiveSheet.columns.autofit()
                    Try
                        ' Row 2 cells only pick the columns here, because EntireColumn widens each
                        ' selection to whole columns. A to D, F to J and N to P are set left; E
                        ' (pin code) and K to M (phone, mobile, fax) are set right.
                        cn.ActiveSheet.Range("A2:D2").Select
                        cn.Selection.entirecolumn.select
                        cn.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        cn.ActiveSheet.Range("E2").Select
                        cn.Selection.entirecolumn.select
                        cn.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        cn.ActiveSheet.Range("F2:J2").Select
                        cn.Selection.entirecolumn.select
                        cn.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        cn.ActiveSheet.Range("K2:M2").Select
                        cn.Selection.entirecolumn.select
                        cn.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        cn.ActiveSheet.Range("N2:P2").Select
                        cn.Selection.entirecolumn.select
                        cn.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Try
                            ' AutoFilter on A1 covers the contiguous data region and adds
                            ' dropdowns to the header row. A failure here is ignored so the rest
                            ' of the formatting still runs.
                            cn.Range("A1").Select()
                            cn.Selection.AutoFilter
                        Catch ex As Exception
                        End Try
                        Try
                            ' Errors from these two calls are swallowed, so the sheet keeps its
                            ' current column and sheet names if they throw.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try

                        cn.ActiveSheet.cells(1, 1).select

                    Catch ex As Exception
                    End Try


                Catch ex As Exception
                    ' If formatting throws, progress is ended and alerts are turned back on.
                    ' Execution then still reaches the EndProgressBar call below.
                    EndProgressBar()
                    cn.DisplayAlerts = True
                End Try

                ' This is the normal-path end of progress, reached after formatting whether it
                ' succeeded or failed. The outer catches end progress only when an error escapes
                ' the inner blocks.
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
