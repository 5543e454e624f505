' Runs two bulk jobs for the accounting program on the active Excel sheet: deleting stock items,
' and moving ledgers or stock items under a new parent. ValidateOrImport picks the mode for each
' job. "Validate" checks the sheet against name lists fetched from the open company. Any other
' value builds an import envelope of Delete or Alter messages, which goes to the program when
' rb_Tally is checked or to a timestamped file in txt_FolderPath when rb_XML is. The fetch
' routines show failure by leaving the active sheet unchanged, so each step compares sheet names
' before and after, while form fields such as Org_ActShtName, NumRows and DupShtName carry sheet
' state between steps.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.Win32.TaskScheduler
Imports System
Imports System.Net.WebRequestMethods
Imports System.Security.Principal
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Tools.Ribbon
Imports System.IO.Path
Imports WINCER_Tab
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel.Shape

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validate copies the user's sheet and keeps only the rows whose name is not on the list sheet
    ''' made by ListOfStockItems2Delete. Import instead sends one Delete message for each name in
    ''' column A of that list sheet.
    ''' </summary>
    Private Sub DeleteStockItemsIntally()
        ' Remembered so validation can copy this sheet and return to it once the list sheet has
        ' become active.
        Org_ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        ListOfStockItems2Delete()
        ' ListOfStockItems2Delete leaves its list sheet active only when it has marked the stock items.
        If Globals.ThisAddIn.Application.ActiveSheet.Name <> DupShtName Then Exit Sub
        If ValidateOrImport = "Validate" Then
            Try
                Globals.ThisAddIn.Application.Sheets(Org_ActShtName).Select()
                ' After the Select, ActiveSheet is the original sheet again, so the copy lands
                ' just before it and becomes the active sheet the rest of this block edits.
                Globals.ThisAddIn.Application.Sheets(Org_ActShtName).Copy(Before:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "StkItemswithTrans"
                Catch ex As Exception
                    ' The first rename fails when a sheet with that name already exists, and the
                    ' minute suffix gives a second name to try.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "StkItemswithTrans" & "_" & Now.Minute
                End Try
                Dim LastRow As Integer
                LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                LedgersWithTrans = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Validate"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                ' MATCH looks up the column A name in rows 2 to RowCnt4LedTrans of column A on the
                ' list sheet. A name found there is copied into B, and a name not found leaves
                ' #N/A, because the IF passes the MATCH error through.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(MATCH(RC[-1]," & DupShtName & "!R2C1:R" & RowCnt4LedTrans & "C1,0),RC[-1],"""")"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & LastRow))

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & LastRow & "").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                ' Pasting values fixes the results in place, so the Replace below works on the
                ' #N/A values rather than on formula text.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' Column B is now blank for names missing from the list and holds the name for
                ' names found in it.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRow & "").Select()
                ' Filtering on non-blank B leaves only the names found on the list visible.
                ' Deleting the selected rows 2 to LastRow then removes those visible rows, so the
                ' copy keeps only stock items that are not on the list.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$B$" & LastRow & "").AutoFilter(Field:=2, Criteria1:="<>")
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The filter is cleared so the remaining rows show before the helper column B is
                ' removed.
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                ' Alerts stay off for the rest of this method once set here.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            ' Runs whether or not the Try block finished, because its Catch is empty.
            Globals.ThisAddIn.Application.Sheets(Org_ActShtName).Select()
            MessageBox.Show("Delete StockItems validation has been completed successfully.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Try
                ' The active sheet is still the list sheet here, so the Delete messages come from
                ' its column A, not from the user's original sheet.
                NumRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim xmlstr As String
                xmlstr = ""
                xmlstr = xmlstr & "<ENVELOPE>" & vbCrLf
                xmlstr = xmlstr & "<HEADER>" & vbCrLf
                xmlstr = xmlstr & "<VERSION>1</VERSION>" & vbCrLf
                xmlstr = xmlstr & "<TALLYREQUEST>Import</TALLYREQUEST>" & vbCrLf
                xmlstr = xmlstr & "<TYPE>Data</TYPE>" & vbCrLf
                xmlstr = xmlstr & "<ID>All Masters</ID>" & vbCrLf
                xmlstr = xmlstr & "</HEADER>" & vbCrLf
                xmlstr = xmlstr & "<BODY>" & vbCrLf
                xmlstr = xmlstr & "<DESC>" & vbCrLf
                xmlstr = xmlstr & "<STATICVARIABLES>" & vbCrLf
                xmlstr = xmlstr & "<IMPORTDUPS>@@DupIgnoreCombine</IMPORTDUPS>" & vbCrLf
                xmlstr = xmlstr & "</STATICVARIABLES>" & vbCrLf
                xmlstr = xmlstr & "</DESC>" & vbCrLf
                xmlstr = xmlstr & "<DATA>" & vbCrLf

                change_symbol()
                count = 1
                ' count starts at 1 and is raised before each read, so the header row is skipped.
                ' With NumRows = 4 the loop reads rows 2, 3 and 4.
                While count < NumRows
                    processThread.Show("Converting Stockitems as XML in row of " & count & " out of " & NumRows & "...Please Wait")
                    count = count + 1
                    StockItemName = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 1).Value
                    ' A blank name adds no message and is not counted.
                    If StockItemName = "" Then
                    Else
                        xmlstr = xmlstr & "<TALLYMESSAGE xmlns:UDF=" & Chr(34) & "TallyUDF" & Chr(34) & ">" & vbCrLf
                        ' The escaped name goes into both the NAME attribute and the NAME element.
                        xmlstr = xmlstr & "<STOCKITEM NAME=" & Chr(34) & EscapeMarkupCharacters(StockItemName) & Chr(34) & " ACTION=" & Chr(34) & "Delete" & Chr(34) & ">" & vbCrLf
                        xmlstr = xmlstr & "<NAME>" & EscapeMarkupCharacters(StockItemName) & "</NAME>" & vbCrLf
                        xmlstr = xmlstr & "</STOCKITEM>" & vbCrLf
                        xmlstr = xmlstr & "</TALLYMESSAGE>" & vbCrLf
                        ' This form field is only added to here and never reset, so it keeps
                        ' growing across calls.
                        CountOfDeletedStockItems += 1
                    End If
                    ' The progress window is opened and closed once per row.
                    processThread.Close()
                End While
                xmlstr = xmlstr & "</DATA>" & vbCrLf
                xmlstr = xmlstr & "</BODY>" & vbCrLf
                xmlstr = xmlstr & "</ENVELOPE>"
                If rb_Tally.Checked = True Then
                    TallyPushData_Import2Tally(xmlstr)
                ElseIf rb_XML.Checked = True Then
                    Dim Xmlpath As String
                    ' The name follows DeleteStockItems_dd_MMM_yyyy_HH_mm_ss.xml, so two exports
                    ' in the same second build the same path and the second one hits the exists
                    ' branch.
                    Xmlpath = txt_FolderPath.Text & "\DeleteStockItems_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                    If Not System.IO.File.Exists(Xmlpath) Then
                        System.IO.File.WriteAllText(Xmlpath, xmlstr)
                        EndPrb()
                        Dim MSGBX As New Frm_MessageBox
                        MSGBX.Text = "Stock Items"
                        MSGBX.lbl_Message.Text = "StockItems are converted to xml format"
                        MSGBX.ShowDialog()
                    Else
                        EndPrb()
                        MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Leaving here skips the final A1 selection.
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

    ''' <summary>
    ''' Returns Nothing unchanged. Otherwise it replaces &lt;, &gt; and the double quote with
    ''' entities and leaves every other character as it is.
    ''' </summary>
    Private Shared Function EscapeMarkupCharacters(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function
    ''' <summary>
    ''' Both alter entry points pass the XML element name that becomes the master tag in each Alter
    ''' message.
    ''' </summary>
    Private Sub Alter_ParentsOfLedgers()
        AlterParentOfMasters("LEDGER")
    End Sub

    Private Sub Alter_StockGroupForStockItems()
        AlterParentOfMasters("STOCKITEM")
    End Sub

    ''' <summary>
    ''' Runs ListOf… (which fetches the names into a new active sheet), reads column A of that sheet
    ''' from row 2 and deletes it. Returns Nothing when no sheet was added (no connection).
    ''' </summary>
    Private Function NamesFromTallyList(ByVal ListOf As System.Action) As HashSet(Of String)
        Dim before As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        ListOf()
        If Globals.ThisAddIn.Application.ActiveSheet.Name = before Then Return Nothing
        ' OrdinalIgnoreCase together with the Trim below makes "Cash " and "cash" the same entry
        ' for later Contains checks.
        Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim rows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        For r As Integer = 2 To rows
            Dim v As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Value)
            If v <> "" Then names.Add(v.Trim())
        Next
        ' Alerts are turned off so deleting the fetched sheet does not stop for confirmation.
        ' Reselecting before returns the caller to its own sheet, and AlterParentOfMasters relies
        ' on that when it reads cells from ActiveSheet afterwards.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.Delete()
        Globals.ThisAddIn.Application.Sheets(before).Select()
        Return names
    End Function

    ''' <summary>
    ''' Sheet with the master name in column A and its new parent (group or stock group) in column B.
    ''' Validate marks in yellow the names and parents that the open company lacks; otherwise one
    ''' Alter message per row, with the new PARENT, goes to the accounting program or to an XML file.
    ''' </summary>
    Private Sub AlterParentOfMasters(ByVal MasterTag As String)
        Org_ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' NumRows is read from the user's sheet before any list is fetched, and later reads use
        ' the same sheet because NamesFromTallyList reselects it.
        NumRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim label As String = If(MasterTag = "LEDGER", "Ledgers", "Stock Items")
        If ValidateOrImport = "Validate" Then
            Try
                Dim masterNames As HashSet(Of String)
                Dim parentNames As HashSet(Of String)
                If MasterTag = "LEDGER" Then
                    masterNames = NamesFromTallyList(AddressOf ListOfLedgers)
                    If masterNames Is Nothing Then Exit Sub
                    ' If this second fetch fails, the master list has already been read and
                    ' removed, and the check below exits without marking anything.
                    parentNames = NamesFromTallyList(AddressOf ListOfParents)
                Else
                    masterNames = NamesFromTallyList(AddressOf ListOfStockItems)
                    If masterNames Is Nothing Then Exit Sub
                    parentNames = NamesFromTallyList(AddressOf ListOfStockGroups)
                End If
                If parentNames Is Nothing Then Exit Sub
                ' Both forms of the top-level parent are added by hand, so a row that names either
                ' form in column B is not marked missing.
                parentNames.Add("Primary")
                parentNames.Add(ChrW(4) & " Primary")
                Dim notFound As Integer = 0
                ' Column 1 is checked against the master names and column 2 against the parent
                ' names, skipping blank cells. notFound counts cells, not rows, so a row whose
                ' name and parent are both missing adds 2.
                For r As Integer = 2 To NumRows
                    For c As Integer = 1 To 2
                        Dim v As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value)
                        If v = "" Then Continue For
                        If Not If(c = 1, masterNames, parentNames).Contains(v.Trim()) Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Interior.Color = 65535
                            notFound += 1
                        End If
                    Next
                Next
                ' Saving writes the highlights to the workbook file, even when nothing was marked.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                If notFound = 0 Then
                    MessageBox.Show("Alter parents of " & label & " validation has been completed successfully.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(notFound & " name(s) highlighted in the sheet are not available in Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
            End Try
        Else
            Try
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
                For r As Integer = 2 To NumRows
                    Dim name As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Value)
                    Dim parent As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value)
                    ' Rows with either the name or the parent blank are left out of the import.
                    If name = "" Or parent = "" Then Continue For
                    ' Trimming comes before escaping, so the escaped text has no leading or
                    ' trailing spaces. SecurityElement.Escape replaces &, <, >, the double quote
                    ' and the apostrophe.
                    name = System.Security.SecurityElement.Escape(name.Trim())
                    parent = System.Security.SecurityElement.Escape(parent.Trim())
                    Xml = Xml + "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf
                    ' MasterTag supplies the element name, so the same loop yields LEDGER or
                    ' STOCKITEM messages.
                    Xml = Xml + "<" & MasterTag & " NAME=""" + name + """ ACTION=""Alter"">" & vbCrLf
                    Xml = Xml + "<NAME>" + name + "</NAME>" & vbCrLf
                    Xml = Xml + "<PARENT>" + parent + "</PARENT>" & vbCrLf
                    Xml = Xml + "</" & MasterTag & ">" & vbCrLf
                    Xml = Xml + "</TALLYMESSAGE>" & vbCrLf
                Next
                Xml = Xml + "</DATA>" & vbCrLf
                Xml = Xml + "</BODY>" & vbCrLf
                Xml = Xml + "</ENVELOPE>"
                If rb_Tally.Checked = True Then
                    TallyPushData_Import2Tally(Xml)
                ElseIf rb_XML.Checked = True Then
                    ' The label with its spaces removed gives AlterParents_Ledgers_ or
                    ' AlterParents_StockItems_, followed by the timestamp.
                    Dim xmlFilePath As String = txt_FolderPath.Text + "\AlterParents_" + label.Replace(" ", "") + "_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"
                    If Not System.IO.File.Exists(xmlFilePath) Then
                        System.IO.File.WriteAllText(xmlFilePath, Xml)
                        EndPrb()
                        Dim msgForm As New Frm_MessageBox
                        msgForm.Text = label
                        msgForm.lbl_Message.Text = label & " are converted to xml format"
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
        ' Reached after either branch, unless the file-exists case has already left the method.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

End Class
