' Builds an Excel trial-balance sheet from two sources: a ledger list read over ODBC, and an XML
' trial-balance reply. The ledger list (name, parent, primary group) is first pulled into a
' temporary staging sheet through a query table. The XML reply is parsed into the form's grid, and
' each grid row is then matched by name against the staging sheet to pick up its parent and
' primary group. The grid is pasted into a new sheet through the clipboard and formatted, and the
' staging sheet is deleted. Load_Records asks for confirmation, builds the XML request, stores it
' in gReSecFld and writes an activity log entry. TB_Grp_Led_Wise runs the same pipeline without
' prompting or logging, reusing the request text already held in gReSecFld.
Imports System.Windows.Forms
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
''' <summary>
''' Form that owns Dgv_TrailBalance, an eleven-column grid. Column 0 holds the ledger name, columns
''' 1 to 8 hold amounts and percentages, and columns 9 and 10 hold parent and primary group; the
''' grid is the buffer between the parsed reply and the output worksheet.
''' </summary>
Public Class Frm_Tally_TBReport

    Private Sub Frm_Tally_TBReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Stores the label text in the shared QuickTip field each time the form loads; the same
        ' label is written to the activity log as ALgReintFld.
        QuickTip = "Ledgers & Groups"
    End Sub
    Private Function ConvertToLetter(ByVal num As Integer) As String
        ' Shifts to a 0-based index so that 1 maps to "A": for example, 11 becomes 10, which gives
        ' Chr(75) = "K".
        num -= 1
        ' Zero, negative numbers and anything past 702 (ZZ) produce "-" instead of a letter.
        If num < 0 Or num >= 702 Then
            Return "-"
        End If

        If num < 26 Then
            Return Chr(num + 65)
        Else
            ' Two-letter case: the quotient picks the first letter (offset 64, because it is at
            ' least 1) and the remainder picks the second. For example, 28 becomes 27, 27 \ 26 = 1
            ' gives "A", and 27 Mod 26 = 1 gives "B", so the result is "AB". For 702: 701 \ 26 =
            ' 26 gives "Z" and 701 Mod 26 = 25 gives "Z".
            Return Chr(num \ 26 + 64) + Chr(num Mod 26 + 65)
        End If
    End Function
    ''' <summary>
    ''' Drops the runtime wrapper's reference to a COM object and swallows any error, for example
    ''' when the argument is not a COM object.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release threw, so a garbage collection is forced on every
            ' call.
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Full import with a confirmation prompt. The steps run in order: ODBC ledger list into the
    ''' staging sheet, XML request and reply, parse into the grid, merge parent and group by name,
    ''' log the activity, build the output sheet, delete the staging sheet. Each early exit closes
    ''' the progress bar.
    ''' </summary>
    Public Sub Load_Records()
        Dim NewWorksheet As String = Nothing
        ' The grid is cleared before the prompt, so declining the import still leaves it empty.
        Me.Dgv_TrailBalance.Rows.Clear()
        ' Any answer other than Yes (No, or closing the box) stops here with nothing added to the
        ' workbook.
        If MessageBox.Show("Do you want to import ""Trial Balance - Ledger-wise with Group & Transactions"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.Yes Then
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End If
        Try
            ' Screen updates and alerts stay off until the end. Alerts must be off so that the
            ' later sheet deletions run without a confirmation dialog.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim Primary_Cols As String = Nothing
            Dim Primary_Table As String = Nothing

            Dim i As Integer

            ' Three ledger attributes, aliased to plain column names; the merge step later reads
            ' them back as columns A, B and C of the staging sheet.
            Primary_Cols = "$Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group]"
            Primary_Table = "ListofAllLedgers"


            ' The progress bar is opened here, and every exit path below closes it with
            ' EndProgressBar.
            STartProgressBar()

            Dim objCmd1 As Object = Nothing
            Dim ObjRs As Object = Nothing

            Try
                ' Chooses the DSN that matches the process bitness: a 4-byte pointer means a
                ' 32-bit process and the 32-bit DSN, an 8-byte pointer the 64-bit DSN.
                If IntPtr.Size = 4 Then
                    objCmd1 = CreateObject("ADODB.Connection")
                    objCmd1.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    objCmd1 = CreateObject("ADODB.Connection")
                    objCmd1.Open("DSN=TallyODBC64_9000;")

                End If

            Catch ex As Exception
                ' When the connection cannot be opened, the progress bar is closed, Excel's
                ' settings are restored and the user is asked to open the source and select a
                ' company. The import then stops before any sheet is added.
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim lngRecCount1 As Integer = 1
            Try

                ObjRs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor location, and the Open arguments 1 and 3 request
                ' a keyset cursor with optimistic locking. The client cursor holds the rows
                ' locally for the query table.
                ObjRs.CursorLocation = 3
                ObjRs.Open("Select " & Primary_Cols & " from  " & Primary_Table & " ", objCmd1, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' If the query fails, the open connection is closed before the same message and
                ' exit as above.
                objCmd1.Close()
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' If a sheet named TB_Trans already exists, the rename throws and the fallback appends
            ' the current minute, so at 14:07 the name is "TB_Trans_7". NewWorksheet keeps
            ' whichever name was set so that the later deletions target it.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Trans"
                NewWorksheet = "TB_Trans"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Trans_" & Now.Minute
                NewWorksheet = "TB_Trans_" & Now.Minute
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Dim qt As Excel.QueryTable
            ' Binds a query table on the staging sheet to the open recordset, anchored at A1.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ObjRs,
                   Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet

            qt.Refresh()

            ' The connection can be closed once the refresh has copied the values into the sheet.
            objCmd1.Close()
            objCmd1 = Nothing

            Dim rowno, columno As Long

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                'Healine Update
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Extends the selection from A1 to the last filled header cell on the right, so
                ' the replace below touches only the header row.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    .Select()
                End With
                ' Removes any "$" from the header cells, matching part of the cell text. The fixed
                ' names written next then set A1 to C1 exactly in any case.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"

                'Sheet Tab Color
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                'Auto fit the stored data
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                'Freezing The Panes
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                'Auto fit the stored data
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' The header and sheet-name adjustments run with their errors ignored, so a
                    ' failure in either does not stop the import.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                'Healine Update
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                EndProgressBar()

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            Try
                If 1 = 1 Then
                    Dim GetRequestStr As String = Nothing

                    RequestXML = Nothing

                    Try
                        STartProgressBar()

                        ' Export request for the trial-balance report in XML, with opening
                        ' balances, transactions and percentages switched on and net display off.
                        ' The TDL section modifies the report to set IsLedgerWise. The parser
                        ' below reads the DSPOPAMT, DSPDRAMT, DSPCRAMT, DSPPERC and DSPCLAMT
                        ' elements that these options produce.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowNett>No</DSPShowNett><DSPShowOpening>Yes</DSPShowOpening><DSPShowTrans>Yes</DSPShowTrans><DSPShowPerc>Yes</DSPShowPerc></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD>  SET: IsLedgerWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                        Try
                            ' Keeps the request text in gReSecFld: TB_Grp_Led_Wise reuses it as
                            ' its request, and the activity log copies it into ALgReSecFld.
                            gReSecFld = RequestXML
                        Catch ex As Exception
                        End Try

                        GetRequestStr = Nothing
                        ' RequestXML is set just before this call, and the returned string is
                        ' treated as the XML reply.
                        GetRequestStr = Response_TallyRequest()

                        Try
                            GetRequestStr = GetRequestStr.Replace(ChrW(&H1A), "")
                        Catch ex As Exception
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        ' A failure while requesting the reply ends the import after the progress
                        ' bar is closed.
                        EndProgressBar()
                        Exit Sub
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                    ' Comparing with vbNullString is true for both Nothing and "", so a missing or
                    ' empty reply removes the staging sheet and stops before any parsing.
                    If GetRequestStr = vbNullString Then
                        EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Sheets(NewWorksheet).delete()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If
                    Try
                        'Load the xml response string in the xml document
                        Dim xml As New XmlDocument
                        ' With no resolver, no external DTD or entity that the reply refers to is
                        ' fetched while loading.
                        xml.XmlResolver = Nothing
                        xml.Load(New System.IO.StringReader(GetRequestStr))
                        Dim NodeLst As XmlNodeList
                        Dim AlphaNode As XmlNodeList
                        ' The absolute path matches the document root only when it is named
                        ' ENVELOPE, so this loop runs once or not at all. With no match the grid
                        ' stays empty and no output sheet is built.
                        NodeLst = xml.DocumentElement.SelectNodes("/ENVELOPE")

                        Dim GrName As String = ""
                        Dim Alias_s As String = ""
                        Dim MainRec As String = ""
                        For Each nodchi As XmlNode In NodeLst
                            ' i is the position of the current DSPACCNAME child. It is reset for
                            ' each envelope and compared with j below to pick the matching
                            ' DSPACCINFO.
                            i = 0
                            AlphaNode = nodchi.SelectNodes("DSPACCNAME")
                            For Each AlphaSelnode As XmlNode In AlphaNode
                                GrName = ""
                                Try
                                    ' A name entry without DSPDISPNAME makes SelectSingleNode
                                    ' return Nothing, so InnerText throws. The error is swallowed
                                    ' and the row is added with an empty name.
                                    GrName = AlphaSelnode.SelectSingleNode("DSPDISPNAME").InnerText

                                Catch ex As Exception
                                End Try
                                Dim GroupNodes As XmlNode

                                Dim ChildNode As XmlNodeList
                                Dim j As Integer = 0

                                Dim OpDebit As String
                                Dim ClDebit As String
                                Dim OpCredit As String
                                Dim ClCredit As String
                                Try
                                    ' Every DSPACCINFO under the envelope is selected again for
                                    ' each name, so n names scan n infos each.
                                    ChildNode = nodchi.SelectNodes("DSPACCINFO")

                                    For Each GroupNodes In ChildNode
                                        Dim Op_Per As String
                                        Dim Cr_Per As String

                                        ' Names and infos are paired by position: the i-th
                                        ' DSPACCNAME takes the i-th DSPACCINFO. For example, the
                                        ' second name (i = 1) skips info 0, uses info 1 and skips
                                        ' the rest, so the reply must list both in the same order.
                                        If i = j Then
                                            ' Each value is reset so that an element missing for
                                            ' this ledger leaves Nothing instead of the previous
                                            ' ledger's value.
                                            OpDebit = Nothing
                                            ClDebit = Nothing
                                            OpCredit = Nothing
                                            ClCredit = Nothing
                                            Op_Per = Nothing
                                            Cr_Per = Nothing

                                            Try
                                                ' Each field is read in its own Try: a missing
                                                ' element makes SelectSingleNode return Nothing, so
                                                ' InnerText throws, the error is caught, and the
                                                ' field stays Nothing.
                                                OpDebit = GroupNodes.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                            Catch ex As Exception
                                            End Try

                                            Try
                                                ' In spite of its name, ClDebit holds the debit
                                                ' transaction amount (DSPDRAMT). It goes to cell 3,
                                                ' which appears as Trans_Debit on the sheet.
                                                ClDebit = GroupNodes.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                ' Op_Per is the percentage under the debit
                                                ' transaction element, placed in cell 4 (Tr Debit
                                                ' Perc).
                                                Op_Per = GroupNodes.SelectSingleNode("DSPDRAMT/DSPPERC").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                ' OpCredit is the credit transaction amount
                                                ' (DSPCRAMT), placed in cell 5 (Trans_Credit) with
                                                ' its sign kept.
                                                OpCredit = GroupNodes.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText

                                            Catch ex As Exception
                                            End Try
                                            Try
                                                Cr_Per = GroupNodes.SelectSingleNode("DSPCRAMT/DSPPERC").InnerText

                                            Catch ex As Exception
                                            End Try
                                            Try
                                                ' ClCredit is the closing amount (DSPCLAMT). Its
                                                ' sign decides between cell 7 and cell 8 below.
                                                ClCredit = GroupNodes.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText

                                            Catch ex As Exception
                                            End Try

                                            ' Adds one grid row per matched name and info, then
                                            ' fills it by cell index through RowCount - 1.
                                            Me.Dgv_TrailBalance.Rows.Add()
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(0).Value = GrName

                                            ' A "-" in the opening amount marks it as a debit.
                                            ' "-1500.00" goes to Op Bal Debit as "1500.00", while
                                            ' "1500.00" goes to Op Bal Credit unchanged. If
                                            ' ClDebit is Nothing, the call on it
                                            ' throws. The Try above catches it, the row keeps only
                                            ' the cells filled so far, and the remaining infos for
                                            ' this name are skipped.
                                            If OpDebit IsNot Nothing AndAlso OpDebit.Contains("-") Then
                                                Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(1).Value = OpDebit.Replace("-", "")
                                            Else
                                                Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(2).Value = OpDebit
                                            End If
                                            ' The debit transaction amount loses its sign:
                                            ' "-2500.00" becomes "2500.00".
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(3).Value = ClDebit.Replace("-", "")
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(4).Value = Op_Per
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = OpCredit
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(6).Value = Cr_Per
                                            ' Same sign rule as the opening amount: "-800.00" goes
                                            ' to cell 7 (Closing_Debit) as "800.00", and "800.00"
                                            ' goes to cell 8 (Closing_Credit) unchanged.
                                            If ClCredit.Contains("-") Then
                                                Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(7).Value = ClCredit.Replace("-", "")
                                            Else
                                                Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(8).Value = ClCredit

                                            End If

                                        End If
                                        ' j advances for every info, matched or not, so it stays
                                        ' equal to the info's position in ChildNode.
                                        j += 1
                                    Next

                                Catch ex As Exception

                                End Try

                                ' i advances even when the inner Try caught an error, so later
                                ' names stay aligned with their own infos.
                                i += 1
                            Next

                        Next
                        ' Right-aligns columns 1 to 10; column 0 (the name) keeps its default
                        ' alignment.
                        For lngRecCount1 = 1 To Me.Dgv_TrailBalance.Columns.Count - 1
                            Me.Dgv_TrailBalance.Columns(lngRecCount1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Next
                        ' Reads the active sheet, which here is the staging sheet, from row 2
                        ' onward. Each row is compared without regard to case against every grid
                        ' name ("Cash" matches "CASH"), and on a match its parent and primary
                        ' group are copied into cells 9 and 10. If a name appears on several rows,
                        ' the last one wins.
                        For ci% = 2 To Globals.ThisAddIn.Application.ActiveSheet.usedRange.Rows.count
                            For cj% = 0 To Dgv_TrailBalance.RowCount - 1
                                If LCase(Globals.ThisAddIn.Application.Cells(ci%, 1).value) = LCase(Dgv_TrailBalance.Rows(cj%).Cells(0).Value) Then
                                    Me.Dgv_TrailBalance.Rows(cj%).Cells(9).Value = Globals.ThisAddIn.Application.Cells(ci%, 2).value
                                    Me.Dgv_TrailBalance.Rows(cj%).Cells(10).Value = Globals.ThisAddIn.Application.Cells(ci%, 3).value

                                End If
                            Next
                        Next

                        Me.Dgv_TrailBalance.Columns(0).DisplayIndex = 0
                        Me.Dgv_TrailBalance.Columns(1).DisplayIndex = 3
                        Me.Dgv_TrailBalance.Columns(2).DisplayIndex = 4
                        Me.Dgv_TrailBalance.Columns(3).DisplayIndex = 5
                        Me.Dgv_TrailBalance.Columns(4).DisplayIndex = 6
                        Me.Dgv_TrailBalance.Columns(5).DisplayIndex = 7
                        Me.Dgv_TrailBalance.Columns(6).DisplayIndex = 8
                        Me.Dgv_TrailBalance.Columns(7).DisplayIndex = 9
                        Me.Dgv_TrailBalance.Columns(8).DisplayIndex = 10
                        Me.Dgv_TrailBalance.Columns(9).DisplayIndex = 1
                        Me.Dgv_TrailBalance.Columns(10).DisplayIndex = 2

                        ' GFName is both the function name for the activity log and the base name
                        ' passed to ListOfSheetNames for the output sheet.
                        GFName = "TrialBalance_OpTr"
                        Try
                            ' The company lookup runs with its errors ignored, so the log entry is
                            ' still written if it fails.
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        ' Copies the function name, the first and second request fields, and the
                        ' workbook, sheet and path values into the shared ALg and ActivityLog
                        ' fields that TCAAT_AddTo_Table(1) is called with afterward.
                        ALgReActualFuncName = GFName

                        ALgReFirstFld = gReFirstFld

                        ALgReSecFld = gReSecFld
                        Try
                            ' Each workbook lookup has its own Try, so one that fails leaves that
                            ' field as it was without skipping the others.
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

                        ALgReintFld = "Ledgers & Groups"

                        ' The log entry is written before the empty-grid check, so an import that
                        ' parsed no rows is still logged.
                        TCAAT_AddTo_Table(1)

                        ' With no parsed rows, no output sheet is built and only the screen
                        ' updating is restored here.
                        If Dgv_TrailBalance.RowCount = 0 Then
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Exit Sub
                        End If
                        ' The output sheet is added after the active staging sheet and becomes the
                        ' active sheet, so the cell writes below land on it.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                        Dim sheetname__ = GFName
                        Try
                            ' ListOfSheetNames supplies the name based on GFName. If it or the
                            ' rename fails, the sheet keeps the name Excel gave it.
                            Dim NWSName As String = ListOfSheetNames(sheetname__)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = NWSName
                        Catch ex As Exception

                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception
                        End Try
                        For ColNum As Int32 = 0 To Dgv_TrailBalance.Columns.Count - 1
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColNum + 1) = Dgv_TrailBalance.Columns(ColNum).HeaderText.ToString()
                        Next
                        Dim oSheet = Globals.ThisAddIn.Application.ActiveSheet()
                        Dim oMissing = System.Reflection.Missing.Value
                        oSheet.Range("A1", oMissing).EntireRow.Font.Bold = True

                        Me.Dgv_TrailBalance.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Me.Dgv_TrailBalance.SelectAll()
                        Dim MyData As String = TryCast(Dgv_TrailBalance.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(MyData, TextDataFormat.UnicodeText)
                        ' The target range spans the grid's columns from row 2: eleven columns and
                        ' five rows give "A2:K6".
                        oSheet.Range("A2:" & ConvertToLetter(Me.Dgv_TrailBalance.ColumnCount) & (Me.Dgv_TrailBalance.RowCount + 1), oMissing).Select()
                        oSheet.Paste()
                        Clipboard.Clear()
                        oSheet = Nothing
                        releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
                        'Sheet Tab Color
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        'Auto fit the stored data
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        'HealD Update
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening_Debit"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Opening_Credit"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Trans_Debit"
                        Globals.ThisAddIn.Application.Cells(1, 7).Value = "Tr Debit Perc"

                        Globals.ThisAddIn.Application.Cells(1, 8).Value = "Trans_Credit"
                        Globals.ThisAddIn.Application.Cells(1, 9).Value = "Tr Credit Perc"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Closing_Debit"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Closing_Credit"


                        'Freezing The Panes
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        ' Keeps the header row visible on the output sheet, as on the staging
                        ' sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        'Auto fit the stored data
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        ' UsedRange.Columns.Count - 1 lets the 0-based loop cover each used column
                        ' once. After AutoFit, any column wider than 80 is capped at 80 so that
                        ' long names do not produce very wide columns.
                        Dim CCnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        For cs = 0 To CCnt
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, cs + 1).entirecolumn.select()
                            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, cs + 1).select()
                        Next
                        EndProgressBar()

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' The staging sheet is removed only now, after its parent and group values
                        ' have been copied into the grid and pasted. With alerts off, the deletion
                        ' asks for no confirmation.
                        Globals.ThisAddIn.Application.Sheets(NewWorksheet).delete()

                        Try
                            ' Selecting D2:K2 and widening to whole columns right-aligns every
                            ' amount and percentage column, D to K.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:K2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:F").EntireColumn.Select()
                            ' The Comma style goes on Opening_Debit, Opening_Credit and
                            ' Trans_Debit (D to F), then on Trans_Credit (H) and the two closing
                            ' columns (J and K).
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                            ' The two percentage columns (G and I) get a two-decimal percent
                            ' format, so a numeric 0.125 appears as 12.50%.
                            Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Catch ex As Exception
                        End Try
                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("J:K").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Try

                            CType(Globals.ThisAddIn.Application.ActiveSheet, Excel.Worksheet).Range("A1").Select()
                            ' AutoFilter from A1 adds filter drop-downs to the header row of the
                            ' contiguous data block.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try
                        Try
                            'Healine Update
                            HormoniseColName()
                            ' The header and sheet-name adjustments run again, now on the output
                            ' sheet, with their errors ignored.
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        EndProgressBar()

                        ' Normal end of the import: the progress bar is closed and both Excel
                        ' settings are back on.
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    Catch ex As Exception
                        EndProgressBar()
                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Sheets(NewWorksheet).delete()
                        Catch delEx As Exception
                        End Try
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True

                        ' A failure while parsing or building the sheet is shown with its message;
                        ' the staging sheet is removed first if it is still there.
                        MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If
            Catch ex As Exception
                ' Any other failure in the request-and-build phase only restores the Excel
                ' settings, without a message.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' The outermost handler only closes the progress bar; the two lines after it restore
            ' Excel's settings for every path that reaches the end.
            EndProgressBar()
        End Try

        ' Reached on every path that does not leave through Exit Sub, so screen updating and
        ' alerts are always turned back on there.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' The help topic depends on the shared GSTCAAT_SelectState flag: one help file and
            ' page when it is set, another otherwise. Any error from the help viewer is ignored.
            If GSTCAAT_SelectState = True Then
                Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "TrialBalance.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "LedgersandGroupWithTrans.html")
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The same ODBC, staging, parse, merge and paste pipeline as Load_Records, but without the
    ''' prompt, the company lookup or the activity log. The request text comes from gReSecFld, so it
    ''' depends on that field already holding a request, such as the one Load_Records stores.
    ''' </summary>
    Public Sub TB_Grp_Led_Wise()
        Dim NewWorksheet As String = Nothing

        ' Starts from an empty grid so that rows from an earlier import are not mixed into this
        ' one.
        Me.Dgv_TrailBalance.Rows.Clear()

        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Alerts are turned off for the whole run so that the staging-sheet deletions do not
            ' ask for confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim Primary_Cols As String = Nothing
            Dim Primary_Table As String = Nothing
            Dim i As Integer

            Primary_Cols = "$Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group]"
            Primary_Table = "ListofAllLedgers"


            STartProgressBar()

            Dim objCmd1 As Object = Nothing
            Dim ObjRs As Object = Nothing

            Try
                ' Picks the DSN by pointer size, exactly as in Load_Records.
                If IntPtr.Size = 4 Then
                    objCmd1 = CreateObject("ADODB.Connection")
                    objCmd1.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    objCmd1 = CreateObject("ADODB.Connection")
                    objCmd1.Open("DSN=TallyODBC64_9000;")

                End If

            Catch ex As Exception
                ' A connection failure restores the Excel settings and tells the user before
                ' anything is added to the workbook.
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim lngRecCount1 As Integer = 1
            Try

                ObjRs = CreateObject("ADODB.Recordset")
                ' A client-side cursor, opened keyset and optimistic, holds the ledger rows that
                ' the query table reads.
                ObjRs.CursorLocation = 3
                ObjRs.Open("Select " & Primary_Cols & " from  " & Primary_Table & " ", objCmd1, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' On query failure, the connection is closed before the exit.
                objCmd1.Close()
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' The new staging sheet becomes active. Its name falls back to "TB_Trans_" plus the
            ' current minute when "TB_Trans" is taken, and NewWorksheet records which name was
            ' used.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Trans"
                NewWorksheet = "TB_Trans"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Trans_" & Now.Minute
                NewWorksheet = "TB_Trans_" & Now.Minute
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Dim qt As Excel.QueryTable
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ObjRs,
                   Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet

            ' Refresh writes the headers at row 1 and the ledgers from row 2. The connection is
            ' then closed because the sheet now holds the values.
            qt.Refresh()

            objCmd1.Close()
            objCmd1 = Nothing

            Dim rowno, columno As Long

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                'Healine Update
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    .Select()
                End With
                ' Removes "$" from the header row before the three fixed names are written.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"

                'Sheet Tab Color
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                'Auto fit the stored data
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                'Freezing The Panes
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                'Auto fit the stored data
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                'Healine Update
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' Ends the staging phase; the progress bar is reopened for the request below.
                EndProgressBar()

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            Try
                If 1 = 1 Then
                    Dim GetRequestStr As String = Nothing

                    RequestXML = Nothing

                    Try
                        STartProgressBar()
                        ' The request is not rebuilt here. Whatever gReSecFld holds is sent, so
                        ' the reply matches the last request stored there.
                        RequestXML = gReSecFld

                        GetRequestStr = Nothing
                        ' Response_TallyRequest is called once RequestXML is set; its return is
                        ' treated as the XML reply.
                        GetRequestStr = Response_TallyRequest()

                        Try
                            ' Strips U+001A so that the XML loader does not reject the reply. A
                            ' Nothing reply makes Replace throw, which is swallowed here.
                            GetRequestStr = GetRequestStr.Replace(ChrW(&H1A), "")
                        Catch ex As Exception
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception

                        EndProgressBar()
                        Exit Sub
                    End Try


                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    ' A missing or empty reply removes the staging sheet and stops before any
                    ' parsing.
                    If GetRequestStr = vbNullString Then
                        EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Sheets(NewWorksheet).delete()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If
                    Try
                        'Load the xml response string in the xml document
                        Dim xml As New XmlDocument
                        ' Loading without a resolver means no external DTD or entity referenced by
                        ' the reply is fetched.
                        xml.XmlResolver = Nothing
                        xml.Load(New System.IO.StringReader(GetRequestStr))
                        Dim NodeLst As XmlNodeList
                        Dim AlphaNode As XmlNodeList
                        ' Matches only a root element named ENVELOPE; any other root leaves the
                        ' grid empty.
                        NodeLst = xml.DocumentElement.SelectNodes("/ENVELOPE")

                        Dim GrName As String = ""
                        Dim Alias_s As String = ""
                        Dim MainRec As String = ""
                        For Each nodchi As XmlNode In NodeLst
                            i = 0
                            ' Names are taken from the DSPACCNAME children, and i counts them from
                            ' 0 within the envelope.
                            AlphaNode = nodchi.SelectNodes("DSPACCNAME")
                            For Each AlphaSelnode As XmlNode In AlphaNode
                                GrName = ""
                                Try
                                    GrName = AlphaSelnode.SelectSingleNode("DSPDISPNAME").InnerText

                                Catch ex As Exception
                                End Try
                                Dim GroupNodes As XmlNode

                                Dim ChildNode As XmlNodeList
                                Dim j As Integer = 0

                                Dim OpDebit As String
                                Dim ClDebit As String
                                Dim OpCredit As String
                                Dim ClCredit As String
                                Try
                                    ' For each name, every DSPACCINFO is scanned and only the one
                                    ' at the same position (j = i) fills a row.
                                    ChildNode = nodchi.SelectNodes("DSPACCINFO")

                                    For Each GroupNodes In ChildNode
                                        Dim Op_Per As String
                                        Dim Cr_Per As String

                                        If i = j Then
                                            ' The reset keeps a missing element from carrying over
                                            ' the previous ledger's value.
                                            OpDebit = Nothing
                                            ClDebit = Nothing
                                            OpCredit = Nothing
                                            ClCredit = Nothing
                                            Op_Per = Nothing
                                            Cr_Per = Nothing

                                            Try
                                                OpDebit = GroupNodes.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                            Catch ex As Exception
                                            End Try

                                            Try
                                                ' The debit transaction amount goes to cell 3 with
                                                ' its sign removed, whatever its variable name
                                                ' suggests.
                                                ClDebit = GroupNodes.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                Op_Per = GroupNodes.SelectSingleNode("DSPDRAMT/DSPPERC").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                OpCredit = GroupNodes.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText

                                            Catch ex As Exception
                                            End Try
                                            Try
                                                Cr_Per = GroupNodes.SelectSingleNode("DSPCRAMT/DSPPERC").InnerText

                                            Catch ex As Exception
                                            End Try
                                            Try
                                                ' The closing amount's sign decides its column:
                                                ' "-800.00" goes to cell 7 as "800.00", and "800.00"
                                                ' goes to cell 8.
                                                ClCredit = GroupNodes.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText

                                            Catch ex As Exception
                                            End Try

                                            Me.Dgv_TrailBalance.Rows.Add()
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(0).Value = GrName

                                            ' A "-" marks the opening amount as a debit; the sign
                                            ' is dropped and the value goes to Op Bal Debit,
                                            ' otherwise it goes to Op Bal Credit.
                                            If OpDebit IsNot Nothing AndAlso OpDebit.Contains("-") Then
                                                Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(1).Value = OpDebit.Replace("-", "")
                                            Else
                                                Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(2).Value = OpDebit
                                            End If
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(3).Value = ClDebit.Replace("-", "")
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(4).Value = Op_Per
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = OpCredit
                                            Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(6).Value = Cr_Per
                                            If ClCredit.Contains("-") Then
                                                Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(7).Value = ClCredit.Replace("-", "")
                                            Else
                                                Me.Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(8).Value = ClCredit

                                            End If

                                        End If
                                        j += 1
                                    Next

                                Catch ex As Exception

                                End Try

                                ' Counting on after a caught error keeps each later name paired
                                ' with the info at its own position.
                                i += 1
                            Next

                        Next
                        For lngRecCount1 = 1 To Me.Dgv_TrailBalance.Columns.Count - 1
                            Me.Dgv_TrailBalance.Columns(lngRecCount1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Next
                        ' Matches staging-sheet rows from row 2 with grid names, ignoring case,
                        ' and fills Parent and Primary Group. For a repeated name, the last row
                        ' wins.
                        For ci% = 2 To Globals.ThisAddIn.Application.ActiveSheet.usedRange.Rows.count
                            For cj% = 0 To Dgv_TrailBalance.RowCount - 1
                                If LCase(Globals.ThisAddIn.Application.Cells(ci%, 1).value) = LCase(Dgv_TrailBalance.Rows(cj%).Cells(0).Value) Then
                                    Me.Dgv_TrailBalance.Rows(cj%).Cells(9).Value = Globals.ThisAddIn.Application.Cells(ci%, 2).value
                                    Me.Dgv_TrailBalance.Rows(cj%).Cells(10).Value = Globals.ThisAddIn.Application.Cells(ci%, 3).value

                                End If
                            Next
                        Next

                        Me.Dgv_TrailBalance.Columns(0).DisplayIndex = 0
                        Me.Dgv_TrailBalance.Columns(1).DisplayIndex = 3
                        Me.Dgv_TrailBalance.Columns(2).DisplayIndex = 4
                        Me.Dgv_TrailBalance.Columns(3).DisplayIndex = 5
                        Me.Dgv_TrailBalance.Columns(4).DisplayIndex = 6
                        Me.Dgv_TrailBalance.Columns(5).DisplayIndex = 7
                        Me.Dgv_TrailBalance.Columns(6).DisplayIndex = 8
                        Me.Dgv_TrailBalance.Columns(7).DisplayIndex = 9
                        Me.Dgv_TrailBalance.Columns(8).DisplayIndex = 10
                        Me.Dgv_TrailBalance.Columns(9).DisplayIndex = 1
                        Me.Dgv_TrailBalance.Columns(10).DisplayIndex = 2

                        GFName = "TrialBalance_OpTr"
                        ' Unlike Load_Records, no activity log entry is written, so an empty grid
                        ' simply ends the run here.
                        If Dgv_TrailBalance.RowCount = 0 Then
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Exit Sub
                        End If
                        ' The output sheet is placed after the staging sheet and becomes the
                        ' active sheet.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                        Dim sheetname__ = GFName
                        Try
                            ' The sheet name comes from ListOfSheetNames for GFName; on failure
                            ' the default name stays.
                            Dim NWSName As String = ListOfSheetNames(sheetname__)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = NWSName
                        Catch ex As Exception
                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception
                        End Try

                        For ColNum As Int32 = 0 To Dgv_TrailBalance.Columns.Count - 1
                            ' Provisional headers from HeaderText, replaced by the fixed names
                            ' below.
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColNum + 1) = Dgv_TrailBalance.Columns(ColNum).HeaderText.ToString()
                        Next
                        Dim oSheet = Globals.ThisAddIn.Application.ActiveSheet()
                        Dim oMissing = System.Reflection.Missing.Value
                        oSheet.Range("A1", oMissing).EntireRow.Font.Bold = True

                        ' Only data rows are copied: the clipboard holds tab-separated text in
                        ' display order, is pasted into A2 onward, and is then cleared.
                        Me.Dgv_TrailBalance.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Me.Dgv_TrailBalance.SelectAll()
                        Dim MyData As String = TryCast(Dgv_TrailBalance.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(MyData, TextDataFormat.UnicodeText)
                        ' The range spans the grid's columns from row 2 down to row RowCount + 1,
                        ' for example "A2:K6" for five rows.
                        oSheet.Range("A2:" & ConvertToLetter(Me.Dgv_TrailBalance.ColumnCount) & (Me.Dgv_TrailBalance.RowCount + 1), oMissing).Select()
                        oSheet.Paste()
                        Clipboard.Clear()
                        oSheet = Nothing
                        releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
                        'Sheet Tab Color
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        'Auto fit the stored data
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        'HealD Update
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening_Debit"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Opening_Credit"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Trans_Debit"

                        Globals.ThisAddIn.Application.Cells(1, 7).Value = "Tr Debit Perc"

                        Globals.ThisAddIn.Application.Cells(1, 8).Value = "Trans_Credit"
                        Globals.ThisAddIn.Application.Cells(1, 9).Value = "Tr Credit Perc"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Closing_Debit"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Closing_Credit"

                        'Freezing The Panes
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        'Auto fit the stored data
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        ' Each used column is autofitted and then capped at a width of 80.
                        Dim CCnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        For cs = 0 To CCnt
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, cs + 1).entirecolumn.select()
                            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, cs + 1).select()
                        Next
                        EndProgressBar()

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' The staging sheet is deleted only after its parent and group values are
                        ' in the grid and on the output sheet.
                        Globals.ThisAddIn.Application.Sheets(NewWorksheet).delete()

                        Try
                            ' Columns D to K hold the amounts and percentages and are
                            ' right-aligned as whole columns.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:K2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Catch ex As Exception
                        End Try
                        Try
                            ' Comma style goes on D to F, H and J to K; the percent format goes on
                            ' G and I.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:F").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                            ' A numeric 0.125 in this column appears as 12.50%.
                            Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Catch ex As Exception
                        End Try
                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("J:K").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Try
                            'Healine Update
                            HormoniseColName()
                            ' The header and sheet-name adjustments run on the output sheet with
                            ' their errors ignored.
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        EndProgressBar()

                        ' Normal end of the run: both Excel settings are restored after the
                        ' progress bar closes.
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    Catch ex As Exception
                        EndProgressBar()
                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Sheets(NewWorksheet).delete()
                        Catch delEx As Exception
                        End Try
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True

                        ' The failure's message is shown after the staging sheet is removed and
                        ' the Excel settings are back on.
                        MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If
            Catch ex As Exception
                ' Other failures in this phase only restore the Excel settings, without a message.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' The outermost handler closes the progress bar; the final two lines then restore
            ' screen updating and alerts.
            EndProgressBar()
        End Try

        ' Reached on every path that does not use Exit Sub, so Excel is always left with updates
        ' and alerts on there.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


End Class
