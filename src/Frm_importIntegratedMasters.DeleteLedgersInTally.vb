' Turns a worksheet list of ledger names into a Tally delete request, either as an in-workbook
' check or as import XML. DeleteLedgersInTally records the starting sheet, lets
' ListOfLedgers2Delete build the list sheet, and goes on only if that sheet is then active. In
' validate mode it copies the starting sheet and removes from the copy each row whose column A
' name is on the list sheet. In import mode it escapes the list sheet with change_symbol and wraps
' each non-blank name in a Delete LEDGER message, then pushes the XML to Tally or writes it to a
' timestamped file. The fields pass sheet names and the list's row count between these steps.
Imports System.IO
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Net.Mail
Imports System.Management
Imports System.Data.SqlClient
Imports WINCER_PF
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sheet that was active on entry; validate mode copies it and reselects it at the end.
    ''' </summary>
    Dim Org_ActShtName$
    ''' <summary>
    ''' List sheet name, checked against the active sheet and used as the sheet reference in the
    ''' MATCH formula.
    ''' </summary>
    Dim DupShtName$
    ''' <summary>
    ''' Holds the name the validation copy actually received, which may carry the minute suffix.
    ''' </summary>
    Dim LedgersWithTrans$
    ''' <summary>
    ''' Last row of the lookup range on the list sheet; names below it are never matched.
    ''' </summary>
    Dim RowCnt4LedTrans%

    Private Sub DeleteLedgersInTally()
        Org_ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        ListOfLedgers2Delete()
        ' ListOfLedgers2Delete leaves its list sheet active only when it has marked the ledgers.
        If Globals.ThisAddIn.Application.ActiveSheet.Name <> DupShtName Then Exit Sub
        Dim lastrow As Integer
        If ValidateOrImport = "Validate" Then
            Try

                Globals.ThisAddIn.Application.Sheets(Org_ActShtName).Select
                ' The copy goes before the list sheet and becomes the active sheet, so every later
                ' ActiveSheet call works on the copy.
                Globals.ThisAddIn.Application.Sheets(Org_ActShtName).Copy(Before:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                '//If there is already sheet named as LedgersWithTrans,then directly rename with suffix of minute
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LedgerswithTrans"
                Catch ex As Exception
                    ' Renaming throws when the name is taken; the suffix is the current minute
                    ' (0–59), so at 10:07 the copy becomes "LedgerswithTrans_7".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LedgerswithTrans_" & DateAndTime.Now.Minute
                End Try

                lastrow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                LedgersWithTrans = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Validate"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                ' Exact MATCH against column A, rows 2 to RowCnt4LedTrans of the list sheet: a
                ' listed name such as "Cash" returns itself, and an unlisted one makes MATCH
                ' return #N/A.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(MATCH(RC[-1]," & DupShtName & "!R2C1:R" & RowCnt4LedTrans & "C1,0),RC[-1],"""")"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select     'copies B2 
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & lastrow))
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & lastrow).Select
                Globals.ThisAddIn.Application.Selection.Copy
                '//Paste the B2:B-lastrow values back as values
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                ' Pasting as values freezes the results, so later row deletions cannot recalculate
                ' them and Replace can act on the #N/A text.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                Globals.ThisAddIn.Application.CutCopyMode = False
                ' After this, column B is non-blank only for ledgers found on the list.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                Globals.ThisAddIn.Application.Selection.AutoFilter

                '//Filter : Show only the duplicates found in column B
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastrow).Select
                ' Only rows with a non-blank B, the listed ledgers, stay visible; deleting the
                ' earlier selection on a filtered range removes just those visible rows.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$B$" & lastrow).AutoFilter(Field:=2, Criteria1:="<>")
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Clearing the filter leaves only the ledgers that were not on the list.
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Alerts stay off so removing the helper column raises no prompt, and the copy
                ' returns to the original column layout.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

            Catch ex As Exception

            End Try
            ' Reached even when the Try block failed part way, so the success message appears in
            ' either case.
            Globals.ThisAddIn.Application.Sheets(Org_ActShtName).Select
            MessageBox.Show("Delete Ledgers validation has been completed successfully.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Try
                ' Import mode reads the list sheet, which is still active after the check above.
                NumRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim Xml As String = ""
                Xml = Xml + "<ENVELOPE>" & vbCrLf
                Xml = Xml + "<HEADER>" & vbCrLf
                Xml = Xml + "<VERSION>1</VERSION>" & vbCrLf
                Xml = Xml + "<TALLYREQUEST>Import</TALLYREQUEST>" & vbCrLf
                Xml = Xml + "<TYPE>Data</TYPE>" & vbCrLf
                Xml = Xml + "<ID>All Masters</ID>" & vbCrLf
                Xml = Xml + "</HEADER>" & vbCrLf
                Xml = Xml + "<BODY>" & vbCrLf
                Xml = Xml + "<DESC>" & vbCrLf
                Xml = Xml + "<STATICVARIABLES>" & vbCrLf
                Xml = Xml + "<IMPORTDUPS>@@DupIgnoreCombine</IMPORTDUPS>" & vbCrLf
                Xml = Xml + "</STATICVARIABLES>" & vbCrLf
                Xml = Xml + "</DESC>" & vbCrLf
                Xml = Xml + "<DATA>" & vbCrLf
                ' Names are concatenated straight into the XML, so escaping happens before the
                ' loop; the replacements stay in the sheet's cells.
                change_symbol()
                count = 1
                ' count starts at 1 and is incremented before each read, so rows 2 to NumRows are
                ' used and row 1 is skipped as the header; with NumRows = 4 the rows read are 2, 3
                ' and 4.
                While count < NumRows
                    processThread.Show("Converting Ledger as XML in row of " & count & " out of " & NumRows & "...Please Wait")
                    count += 1
                    LedgerName = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 1).Value
                    ' Blank rows add no message and are not counted.
                    If LedgerName = "" Then
                    Else
                        Xml = Xml + "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf

                        Xml = Xml + "<LEDGER NAME=""" + LedgerName + """ ACTION=""Delete"">" & vbCrLf
                        Xml = Xml + "<NAME>""" + LedgerName + """</NAME>" & vbCrLf

                        Xml = Xml + "</LEDGER>" & vbCrLf
                        Xml = Xml + "</TALLYMESSAGE>" & vbCrLf
                        ' Counts generated delete messages, not confirmed deletions, and is not
                        ' reset in this method.
                        CountOfDeletedLedgers = CountOfDeletedLedgers + 1
                    End If
                    processThread.Close()
                End While
                Xml = Xml + "</DATA>" & vbCrLf
                Xml = Xml + "</BODY>" & vbCrLf
                Xml = Xml + "</ENVELOPE>"
                If rb_Tally.Checked = True Then
                    TallyPushData_Import2Tally(Xml)
                ElseIf rb_XML.Checked = True Then
                    ' The name is timestamped to the second, so a clash happens only when the same
                    ' folder is written twice within one second.
                    Dim xmlFilePath As String = txt_FolderPath.Text + "\DeleteLedgers_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"
                    If Not File.Exists(xmlFilePath) Then
                        File.WriteAllText(xmlFilePath, Xml)
                        EndPrb()
                        Dim msgForm As New Frm_MessageBox
                        msgForm.Text = "Ledgers"
                        msgForm.lbl_Message.Text = "Ledgers are converted to xml format"
                        msgForm.ShowDialog()
                    Else
                        EndPrb()
                        MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
            ' Runs after either branch unless an Exit Sub was taken earlier.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
    End Sub



    Protected Sub change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' The & replacement must come first; otherwise the & inside each new &quot; would be
        ' turned into &amp;quot;.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

End Class
