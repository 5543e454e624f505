' Reads the company's password-policy and GST settings through an ODBC data source and lays them
' out on a new worksheet as a two-column Feature/Status list. The single method opens an ADODB
' connection and recordset and pulls the fourteen fields into a QueryTable at A1. It then relabels
' the header row, turns flag values into Yes/No, and transposes the one-row result so each field
' becomes a row. Shared fields (the report name, the re-run field list and the activity-log
' workbook, sheet and path) are set before any output is built. The field order in ResSecurity
' must match the fixed header labels written later, and a failure opening the recordset shows a
' message and exits before any sheet is added.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Diagnostics
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Management
Imports System.Security.Cryptography
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports PRISAREX_PF
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Most steps swallow their own errors, so the report goes on without them; anything thrown
    ''' outside those inner blocks reaches the outer handler, which only ends the progress bar.
    ''' </summary>
    Public Sub GeneralInfo_SecurityFeatures()
        Try
            PRISAREX_PF.processThread.Show("Loading Security Features Results...Please Wait")
            Dim qt As QueryTable
            Dim i As Integer
            Dim sSearchString As String

            Dim myODBCConnection_dmp As Object = Nothing
            Dim ResFinYear_dmp As Object = Nothing
            ' The field list is used verbatim as the SELECT column list and is also stored for
            ' re-runs. Its order fixes which column each header label lands on, so adding or
            ' reordering a field means changing the label block and the A–E/M–N flag ranges too.
            Dim ResSecurity As String

            '*************Code for custom ODBC*************

            ResSecurity = "$EnablePwdPolicy,$RestrictPwdReuse,$ResetPwdOnFirstLogin,$AllowPwdReset,$NotifyOfExpiry,$PwdLength,$LettersInPwd,$NumeralsInPwd,$SpclCharsInPwd,$PwdHistory,$PwdExpiry,$ExpiryNotifPeriod,$IsGSTOn,$IsGSTClassifOn"

            '*************code for custom ODBC*************
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN follows
                ' the bitness of the host process. A failure here is swallowed and only surfaces
                ' when the recordset open fails below.
                If IntPtr.Size = 4 Then                             ''For 32 bit machines
                    myODBCConnection_dmp = CreateObject("ADODB.Connection")
                    myODBCConnection_dmp.Open(("DSN=TallyODBC_9000;"))

                ElseIf IntPtr.Size = 8 Then                             ''For 64 bit machines
                    myODBCConnection_dmp = CreateObject("ADODB.Connection")
                    myODBCConnection_dmp.Open(("DSN=TallyODBC64_9000;"))
                End If

            Catch ex As Exception

            End Try


            Try

                ' Stored before the query runs, so the re-run path and the activity log (through
                ' ALgReSecFld) see the same field list.
                gReSecFld = ResSecurity                                     'For Re_Act
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Try

                ' CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset
                ' and adLockOptimistic. The recordset stays open and is handed to the QueryTable
                ' later, so it must not be closed before the refresh.
                ResFinYear_dmp = CreateObject("ADODB.Recordset")                 '' Open the recordset
                ResFinYear_dmp.CursorLocation = 3

                ResFinYear_dmp.Open("Select " & ResSecurity & " from  Company " & TCmpName & "", myODBCConnection_dmp, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception

                ' On any query failure this closes the connection, ends the progress bar and
                ' restores screen updating before leaving. No sheet has been added at that point,
                ' so nothing is left half built.
                Try
                    myODBCConnection_dmp.Close()
                Catch
                End Try
                HttpReplace()
                EndProgressBar()  ''19/11/2019
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            GFName = "GeneralInfo_SecurityFeatures"
            Try
                GetCompanyName()   '' 22/11/2019
            Catch ex As Exception

            End Try

            ' The ALg fields copy the current re-run settings for the activity log. gReFirstFld is
            ' not assigned in this method, so it carries whatever value it already holds.
            ALgReActualFuncName = "GeneralInfo_SecurityFeatures"
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld

            Try
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name                                  'for activity log
            Catch ex As Exception

            End Try

            Try
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name                                      'for activity log
            Catch ex As Exception

            End Try

            Try
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName                                       'for activity log
            Catch ex As Exception

            End Try
            ' Runs after the activity-log names have been taken from the workbook and sheet that
            ' were active before the new sheet is added.
            TCAAT_AddTo_Table(1)
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ''added on 20 feb
            Try
                ' Sheets.Add makes the new sheet active. If the name is already taken, Excel
                ' raises an error and the current millisecond is appended instead, e.g.
                ' SecurityFeaturesEnabled_347.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "SecurityFeaturesEnabled"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "SecurityFeaturesEnabled" & "_" & Now.Millisecond

            End Try
            Try

                Delimiters()  ''25/11/2019
            Catch ex As Exception

            End Try

            ' The QueryTable is bound to the open recordset, so the field names land in row 1 from
            ' A1 and each record fills the next row.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:= _
            ResFinYear_dmp, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            Try
                ' The Finally block closes the connection even if the refresh fails. That failure
                ' then goes to the outer handler, which ends the progress bar and skips all
                ' formatting.
                qt.Refresh()
            Finally
                myODBCConnection_dmp.Close()
            End Try
            myODBCConnection_dmp = Nothing
            ' A formatting error skips the rest of this block, including the transpose, but the
            ' heading row and the AutoFilter below still run.
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False                          ''for overwrite of output file

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                ' Strips the $ prefixes from the header cells, from A1 to the last filled column.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt _
                        :=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:= _
                        False, ReplaceFormat:=False)

                ' The labels are positional: column 1 is EnablePwdPolicy, column 6 is PwdLength
                ' and column 14 is IsGSTClassifOn, in the same order as ResSecurity.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Enable Password Policy"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Restrict Password Reuse"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Reset Password On FirstLogin"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Allow Password Reset"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Notify On Expiry"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "Password Length"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "Letters in Password"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "Numerals in Password"
                Globals.ThisAddIn.Application.Cells(1, 9).value = "Special Characters in Password"
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Password History"
                Globals.ThisAddIn.Application.Cells(1, 11).value = "Password Expiry"
                Globals.ThisAddIn.Application.Cells(1, 12).value = "Expiry Notification Period"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "Is GST Enabled?"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Is GST Classification Enabled?"
                ' With one header and one record, the used range is $A$1:$N$2. Swapping $A$1 for
                ' $A$2 gives $A$2:$N$2, the data rows only, so the header labels are untouched by
                ' the replaces. This relies on the used range starting at A1.
                sSearchString = Globals.ThisAddIn.Application.ActiveSheet.usedrange.address
                sSearchString = sSearchString.Replace("$A$1", "$A$2")
                Globals.ThisAddIn.Application.ActiveSheet.Range(sSearchString).Select()

                ' Matching is on the whole cell, so values such as 8 are left alone. Any cell in
                ' the data row equal to -1 is converted; 1 and 0 only in the flag columns.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt _
                       :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat _
                       :=False, ReplaceFormat:=False)
                Dim lRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                ' A–E and M–N are the seven on/off fields: the five password-policy switches and
                ' the two GST flags. F–L hold lengths, counts and periods, so a genuine 1 or 0
                ' there stays numeric.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:E" & lRow & ",M2:N" & lRow).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt _
                       :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat _
                       :=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt _
                       :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat _
                       :=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()                                                 ''added on 23/11/2019
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()                                                 ''added on 23/11/2019

                Dim irowcount As Integer
                ' This is one more than the used row count, so the transposed copy is pasted just
                ' below the existing block; with one record, 2 rows give irowcount 3.
                irowcount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extending A1 down and then right selects the contiguous header-plus-data block,
                ' e.g. A1:N2.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & irowcount & "").Select()
                ' Transpose turns 14 columns by 2 rows into 2 columns by 14 rows at A3:B16, with
                ' the labels in column A and the values in column B. With more records, each
                ' record becomes its own column from B onward.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:= _
                XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:= _
                False, Transpose:=True)

                ' Deleting rows irowcount-1 down to 1 removes the original horizontal block. Going
                ' bottom-up keeps each index pointing at an original row, and afterwards the
                ' transposed list sits at A1:B14.
                For i = irowcount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.Delete()
                Next

                Globals.ThisAddIn.Application.ActiveSheet.Range("B7:B10").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B12:B13").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()                                               ''28/11/2019

                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                With Globals.ThisAddIn.Application.ActiveWindow
                    ' SplitColumn 1 with SplitRow 0 freezes only column A, so feature names stay
                    ' visible when scrolling right across several records.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try           'added on 23/11/2019 with try catch
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception                                                         ''added on 24/11/2020

            End Try

            Try
                ' Shifts the list down one row to make room for the Feature/Status heading, which
                ' the AutoFilter below uses as its header row.
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:= _
                                                       XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = " Feature"
                Globals.ThisAddIn.Application.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Status"

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()                                     ''added on 23/11/2019

                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()                                                  'added on 17021 for autofilter
                ' AutoFilter started from A1 covers the current region, meaning the heading plus
                ' the transposed list.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try


        Catch ex As Exception                                       '' added on 12/10/2020
            ' Only the progress bar is closed here; the sheet is left as far as it had been built.
            EndProgressBar()
        End Try

    End Sub

End Class

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
