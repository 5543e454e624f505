Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks the accounting program for the Ledger Vouchers report of one ledger between two dates.
    ''' The narration lines come with it when ShowNarr is "Yes".
    ''' </summary>
    Private Function LedgerVouchersReply(ByVal LedName As String, ByVal FromDate As Date, ByVal ToDate As Date) As String
        RequestXML = "<ENVELOPE>" &
                "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER>" &
                "<BODY><DESC>" &
                "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                "<LEDGERNAME>" & System.Security.SecurityElement.Escape(LedName) & "</LEDGERNAME></STATICVARIABLES>" &
                "<TDL><TDLMESSAGE>" &
                "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" &
                "<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                "<ADD> SET: ExplodeFlag :""" & If(ShowExplodeFlag = "Yes", "Yes", "No") & """</ADD>" &
                "<ADD> SET: SVFROMDATE :""" & FromDate.Day & "/" & FromDate.Month & "/" & FromDate.Year & """</ADD>" &
                "<ADD> SET: SVTODATE :""" & ToDate.Day & "/" & ToDate.Month & "/" & ToDate.Year & """</ADD>" &
                "<ADD> SET:ExplodeNarrFlag :" & If(ShowNarr = "Yes", "Yes", "No") & "</ADD>" &
                "</REPORT>" &
                "</TDLMESSAGE></TDL>" &
                "</DESC></BODY>" &
                "</ENVELOPE>"
        Dim Reply As String = Response_TallyRequest()
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        Return Reply
    End Function

    ''' <summary>
    ''' Adds one grid row per voucher line of a Ledger Vouchers reply: date, ledger, corresponding
    ''' ledger, voucher type, number, debit, credit and narration. With a voucher type list given,
    ''' only lines of its ticked types are kept. Returns the number of rows added.
    ''' </summary>
    Private Function AddLedgerVoucherRows(ByVal Grid As DataGridView, ByVal Reply As String, ByVal LedName As String, ByVal VchTypes As CheckedListBox) As Integer
        Dim Added As Integer = 0
        If Reply = Nothing Then Return 0
        Reply = Regex.Replace(Reply, "&#13;&#10;|&#10;|&#13;|&#4;", " ").Replace(Chr(5), " ")
        Dim xd As New XmlDocument
        Try
            xd.Load(New IO.StringReader(Reply))
        Catch ex As Exception
            GetNewXMLFile(Reply)
            xd.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
        End Try
        Dim Vals() As String = Nothing
        Dim Lines As New List(Of String())
        For Each Node As XmlNode In xd.DocumentElement.ChildNodes
            If Node.NodeType <> XmlNodeType.Element Then Continue For
            Dim Txt As String = Node.InnerText.Trim()
            Select Case Node.Name
                Case "DSPVCHDATE"
                    Vals = New String(7) {}
                    Vals(0) = Txt
                    Vals(1) = LedName
                    Lines.Add(Vals)
                Case "DSPVCHLEDACCOUNT"
                    If Vals IsNot Nothing Then Vals(2) = Txt
                Case "DSPVCHTYPE"
                    If Vals IsNot Nothing Then Vals(3) = If(Txt = "", "-", Txt)
                Case "DSPEXPLVCHNUMBER"
                    ' The number comes as "(No. : 12)"; only the 12 is kept.
                    If Vals IsNot Nothing Then Vals(4) = Regex.Replace(Txt, "^\(\s*No\.\s*:\s*|\)$", "").Trim()
                Case "DSPVCHDRAMT"
                    If Vals IsNot Nothing Then Vals(5) = Txt.Replace("-", "")
                Case "DSPVCHCRAMT"
                    If Vals IsNot Nothing Then Vals(6) = Txt.Replace("-", "")
                Case "VCHLEDNARREXPLOSION"
                    If Vals IsNot Nothing Then Vals(7) = Txt
            End Select
        Next
        For Each Line As String() In Lines
            If VchTypes IsNot Nothing AndAlso Not VchTypes.CheckedItems.Contains(Line(3)) Then Continue For
            Grid.Rows.Add(Line)
            Added += 1
        Next
        Return Added
    End Function

    ''' <summary>
    ''' Writes the grid to a new sheet after the active one, headers in row 1, and returns the sheet
    ''' name. The voucher columns go out, the narration only when it was asked for (the monthly
    ''' tidy-up drops it itself, so KeepText keeps it); the reply carries no bill allocations, so
    ''' the bill-wise columns stay out. Dates and amounts are written as values unless KeepText
    ''' is set.
    ''' </summary>
    Private Function LedgerGridToSheet(ByVal Grid As DataGridView, ByVal ShtName As String, Optional ByVal KeepText As Boolean = False) As String
        Dim ColCnt As Integer = If(KeepText Or ShowNarr = "Yes", 8, 7)
        Dim RowCnt As Integer = Grid.Rows.Count
        If Grid.AllowUserToAddRows Then RowCnt -= 1
        Dim Arr(RowCnt, ColCnt - 1) As Object
        For c As Integer = 0 To ColCnt - 1
            Arr(0, c) = Grid.Columns(c).HeaderText
        Next
        For r As Integer = 0 To RowCnt - 1
            For c As Integer = 0 To ColCnt - 1
                Dim v As Object = Grid.Rows(r).Cells(c).Value
                If Not KeepText AndAlso v IsNot Nothing Then
                    If c = 0 AndAlso IsDate(v) Then
                        v = CDate(v)
                    ElseIf (c = 5 Or c = 6) AndAlso IsNumeric(v) Then
                        v = CDbl(v)
                    End If
                End If
                Arr(r + 1, c) = v
            Next
        Next
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        Try
            ShtName = Regex.Replace(ShtName, "[\\/\?\*\[\]:]", "")
            If ShtName.Length > 28 Then ShtName = ShtName.Substring(0, 28)
            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ShtName)
        Catch ex As Exception
        End Try
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Sht.Range("A1").Resize(RowCnt + 1, ColCnt).Value = Arr
        Sht.Rows(1).Font.Bold = True
        Sht.Tab.ColorIndex = 33
        Try
            Sht.Columns("F:G").Style = "Comma"
        Catch ex As Exception
        End Try
        Sht.Columns.AutoFit()
        Sht.Range("A1").Select()
        Return Sht.Name
    End Function

    ''' <summary>
    ''' Fetches every ledger of the list into the grid and writes them on one sheet, or on one sheet
    ''' per ledger when SepSheets is set. Ledgers with no vouchers are kept in NoRecord_All. Returns
    ''' the names of the sheets written.
    ''' </summary>
    Private Function LedgerVouchersToSheets(ByVal Ledgers As ArrayList, ByVal Grid As DataGridView, ByVal FromDate As Date, ByVal ToDate As Date, ByVal VchTypes As CheckedListBox, ByVal SepSheets As Boolean) As ArrayList
        Dim Sheets As New ArrayList
        NoRecord_All.Clear()
        Grid.Rows.Clear()
        For Each Led As Object In Ledgers
            Dim LedName As String = Led.ToString()
            SelectedLedgerName = LedName
            WINCER_PF.processThread.Show("Extracting " & LedName & " Transactions...Please wait...")
            Dim Reply As String
            Try
                Reply = LedgerVouchersReply(LedName, FromDate, ToDate)
            Catch ex As Exception
                WINCER_PF.processThread.Close()
                EndProgressBar()
                MessageBox.Show("No response received from Tally", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit For
            End Try
            Dim Cnt As Integer = 0
            Try
                Cnt = AddLedgerVoucherRows(Grid, Reply, LedName, VchTypes)
            Catch ex As Exception
            End Try
            If Cnt = 0 Then
                NoRecord_All.Add(LedName)
            ElseIf SepSheets Then
                Sheets.Add(LedgerGridToSheet(Grid, LedName))
                Grid.Rows.Clear()
            End If
        Next
        If Not SepSheets AndAlso Grid.Rows.Count > 0 Then
            Sheets.Add(LedgerGridToSheet(Grid, "LedgerVouchers"))
        End If
        WINCER_PF.processThread.Close()
        Return Sheets
    End Function

    ''' <summary>
    ''' Column options shared by the input and extract tabs, applied to each sheet written: the
    ''' parent and primary group columns, the filter and the frozen header.
    ''' </summary>
    Private Sub FinishLedgerSheets(ByVal Sheets As ArrayList, ByVal AddGroups As Boolean)
        For Each ShtName As String In Sheets
            Globals.ThisAddIn.Application.Sheets(ShtName).Select()
            Del_EmpCol()
            If AddGroups Then
                ActShtName = ShtName
                AddingParentAndPrimaryGroup()
                Globals.ThisAddIn.Application.Sheets(ShtName).Select()
            End If
            Try
                GlobalVariable1.FreezeHeaderRow()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Next
        If NoRecord_All.Count > 0 Then
            MessageBox.Show("No vouchers found for: " & String.Join(", ", NoRecord_All.ToArray()), "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Input tab: the ticked ledgers' vouchers between the input dates, on one sheet or one per
    ''' ledger, with the opening and closing balance rows and the index sheet when asked.
    ''' </summary>
    Private Sub InputTab_Code()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        RequestXML = Nothing
        If Chk_SelectLedger1.CheckedItems.Count = 0 Then
            EndProgressBar()
            MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim Ledgers As New ArrayList(Chk_SelectLedger1.CheckedItems)
        Dim VchTypes As CheckedListBox = If(Rb_SpecificVch1.Checked, Chk_Ext_VchType1, Nothing)
        StartDate1 = Input_StrDate.Value.ToString("dd-MM-yyyy")
        EndDate1 = Input_EndDate.Value.ToString("dd-MM-yyyy")
        Dim Sheets As ArrayList = LedgerVouchersToSheets(Ledgers, DGV_LedVch_Summary1, Input_StrDate.Value.Date, Input_EndDate.Value.Date, VchTypes, Chk_Ledgerwise1.Checked)
        If (Chk_OBCB.Checked Or Chk_OpBalClsBal1.Checked) And Chk_Ledgerwise1.Checked Then
            For Each ShtName As String In Sheets
                Globals.ThisAddIn.Application.Sheets(ShtName).Select()
                Try
                    AddOpeningClosingRows()
                    UpdateOBAndCB()
                Catch ex As Exception
                End Try
            Next
        End If
        FinishLedgerSheets(Sheets, Chk_LNParent.Checked Or Chk_LNPrimaryGroup.Checked Or Chk_CLNParent.Checked Or Chk_CLNPrimaryGroup.Checked)
        Try
            If Chk_IndexSheet1.Checked And Sheets.Count > 0 Then IndexSheet()
        Catch ex As Exception
        End Try
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Adds the ledger's opening balance row (OB, at the start date) above the vouchers of the
    ''' active sheet and its closing balance row below them (CB, at the end date, placed by
    ''' UpdateOBAndCB). The balances are read over ODBC; a positive one is a credit.
    ''' </summary>
    Private Sub AddOpeningClosingRows()
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Dim LedName As String = CStr(Sht.Range("B2").Value)
        Dim OB As Double = 0, CB As Double = 0
        Dim Tconnection As Object = CreateObject("ADODB.Connection")
        Tconnection.Open("DSN=" & If(IntPtr.Size = 8, tconnectionstr, tconnectionstr1) & ";")
        Dim Cmd As Object = CreateObject("ADODB.Command")
        Cmd.ActiveConnection = Tconnection
        Cmd.CommandText = "Select $OpeningBalance, $_ClosingBalance from Ledger Where $Name = ?"
        Cmd.Parameters.Append(Cmd.CreateParameter("Name", 200, 1, 255, LedName))
        Dim Trecordset As Object = CreateObject("ADODB.Recordset")
        Trecordset.Open(Cmd)
        If Not Trecordset.EOF Then
            OB = Val(CStr(If(Trecordset.Fields(0).Value, "")))
            CB = Val(CStr(If(Trecordset.Fields(1).Value, "")))
        End If
        Trecordset.Close()
        Tconnection.Close()
        Sht.Rows(2).Insert()
        Sht.Range("A2").Value = Input_StrDate.Value.Date
        Sht.Range("B2").Value = LedName
        Sht.Range("D2").Value = "OB"
        Sht.Cells(2, If(OB > 0, 7, 6)).Value = Math.Abs(OB)
        Dim LastRow As Integer = Sht.UsedRange.Rows.Count + 1
        Sht.Cells(LastRow, 1).Value = Input_EndDate.Value.Date
        Sht.Cells(LastRow, 2).Value = LedName
        Sht.Cells(LastRow, 5).Value = "CB"
        Sht.Cells(LastRow, If(CB > 0, 7, 6)).Value = Math.Abs(CB)
    End Sub

    ''' <summary>
    ''' Extract tab: the ledgers picked by group, by name or by a containing text, fetched for the
    ''' extract dates (only the ticked voucher types when asked), with the inventory lines,
    ''' the corresponding-ledger columns, trendlines and index sheet as the options say.
    ''' </summary>
    Private Sub ExtractTab_Code()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        RequestXML = Nothing
        Dim Ledgers As New ArrayList
        If Rb_Group.Checked Then
            Ledgers.AddRange(Chk_Grpledger.CheckedItems)
        ElseIf Rb_Containing.Checked Then
            Ledgers.AddRange(Chk_Containing.CheckedItems)
        Else
            Ledgers.AddRange(Chk_SelectLedger.CheckedItems)
        End If
        If Ledgers.Count = 0 Then
            EndProgressBar()
            MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim VchTypes As CheckedListBox = If(Rb_SpecificVch.Checked, Chk_Ext_VchType, Nothing)
        StartDate1 = Ext_StrDate.Value.ToString("dd-MM-yyyy")
        EndDate1 = Ext_EndDate.Value.ToString("dd-MM-yyyy")
        Dim Sheets As ArrayList = LedgerVouchersToSheets(Ledgers, DGV_LedVch_Summary, Ext_StrDate.Value.Date, Ext_EndDate.Value.Date, VchTypes, Chk_Ledgerwise.Checked)
        FinishLedgerSheets(Sheets, Chk_LNParent_Ext.Checked Or Chk_LNPrimaryGrp_Ext.Checked Or Chk_CLN_Parent_Ext.Checked Or Chk_CLN_PrimaryGrp_Ext.Checked)
        If Sheets.Count = 0 Then
            EndProgressBar()
            Exit Sub
        End If
        If Chk_InvTrans.Checked Then
            For Each Led As Object In Ledgers
                If NoRecord_All.Contains(Led.ToString()) Then Continue For
                SelectedLedgerName = Led.ToString()
                Try
                    Inventory_Transaction()
                Catch ex As Exception
                End Try
            Next
        End If
        Globals.ThisAddIn.Application.Sheets(Sheets(Sheets.Count - 1)).Select()
        WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            If Chk_Columnar.Checked Then Load_CorrespondingLedgerName()
        Catch ex As Exception
        End Try
        Try
            If Chk_Trendlines.Checked Then DB_TrendLines()
        Catch ex As Exception
        End Try
        Try
            If Chk_IndexSheet.Checked Then
                IndexSheet()
                Globals.ThisAddIn.Application.Sheets(WorksheetName).Select()
            End If
        Catch ex As Exception
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Adds the Closing_Balance column to the active voucher sheet: rows are ordered by ledger and
    ''' date, and the last row of each day carries that ledger's running debit less credit.
    ''' </summary>
    Private Sub Daily_BreakUps()
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Dim LastRow As Integer = Sht.UsedRange.Rows.Count
        Dim LastCol As Integer = Sht.UsedRange.Columns.Count
        Dim DrCol As Integer = 0, CrCol As Integer = 0
        For c As Integer = 1 To LastCol
            Select Case CStr(If(Sht.Cells(1, c).Value, ""))
                Case "Debit" : DrCol = c
                Case "Credit" : CrCol = c
            End Select
        Next
        If DrCol = 0 Or CrCol = 0 Or LastRow < 2 Then Exit Sub
        With Sht.Sort
            .SortFields.Clear()
            .SortFields.Add(Key:=Sht.Range("B2:B" & LastRow), Order:=Excel.XlSortOrder.xlAscending)
            .SortFields.Add(Key:=Sht.Range("A2:A" & LastRow), Order:=Excel.XlSortOrder.xlAscending)
            .SetRange(Sht.Range(Sht.Cells(1, 1), Sht.Cells(LastRow, LastCol)))
            .Header = Excel.XlYesNoGuess.xlYes
            .Apply()
        End With
        Sht.Cells(1, LastCol + 1).Value = "Closing_Balance"
        Dim Bal As Double = 0
        For r As Integer = 2 To LastRow
            Dim Led As String = CStr(If(Sht.Cells(r, 2).Value, ""))
            If r > 2 AndAlso Led <> CStr(If(Sht.Cells(r - 1, 2).Value, "")) Then Bal = 0
            Bal += Val(CStr(If(Sht.Cells(r, DrCol).Value, ""))) - Val(CStr(If(Sht.Cells(r, CrCol).Value, "")))
            If r = LastRow OrElse Led <> CStr(If(Sht.Cells(r + 1, 2).Value, "")) OrElse CStr(Sht.Cells(r, 1).Value) <> CStr(Sht.Cells(r + 1, 1).Value) Then
                Sht.Cells(r, LastCol + 1).Value = Bal
                If Bal < 0 Then Sht.Cells(r, LastCol + 1).Font.ColorIndex = 3
            End If
        Next
        Sht.Columns(LastCol + 1).Style = "Comma"
    End Sub

    ''' <summary>
    ''' One month of the monthly tab: the selected ledgers' vouchers of that month of the financial
    ''' year in Txt_FinYear, parsed by the month's pair of parsing routines into the monthly grid
    ''' and written to a sheet named after the month, which is left active.
    ''' </summary>
    Private Sub MonthLedgerVouchers(ByVal MonthNo As Integer)
        Dim Yr As Integer = CInt(Val(Txt_FinYear.Text)) + If(MonthNo < 4, 1, 0)
        Dim FromDate As New Date(Yr, MonthNo, 1)
        Dim ToDate As Date = FromDate.AddMonths(1).AddDays(-1)
        Dim Ledgers As ArrayList = If(Rb_Group2.Checked, GrpSel, If(Rb_Containing2.Checked, ConSel, LedSel))
        Dim Pair As Integer = ((MonthNo + 8) Mod 12) Mod 4
        DGV_LedVch_Summary2.Rows.Clear()
        For Each Led As Object In Ledgers
            Ledger = Led.ToString()
            Try
                responseFromTallyServer = LedgerVouchersReply(Ledger, FromDate, ToDate)
            Catch ex As Exception
                MessageBox.Show("No response received from Tally", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            If responseFromTallyServer = Nothing Then Continue For
            If Rb_SpecificVch2.Checked Then
                Select Case Pair
                    Case 0 : Optimise_Code3()
                    Case 1 : Optimise_Code7()
                    Case 2 : Optimise_Code11()
                    Case Else : Optimise_Code15()
                End Select
            Else
                Select Case Pair
                    Case 0 : Optimise_Code1()
                    Case 1 : Optimise_Code5()
                    Case 2 : Optimise_Code9()
                    Case Else : Optimise_Code13()
                End Select
            End If
        Next
        If DGV_LedVch_Summary2.Rows.Count = 0 Then Exit Sub
        SheetFileName = LedgerGridToSheet(DGV_LedVch_Summary2, MonthName(MonthNo, True) & "_" & Yr, True)
        Select Case Pair
            Case 0 : If Rb_SpecificVch2.Checked Then Optimise_Code4() Else Optimise_Code2()
            Case 1 : Optimise_Code6()
            Case 2 : If Rb_SpecificVch2.Checked Then Optimise_Code12() Else Optimise_Code10()
            Case Else : If Rb_SpecificVch2.Checked Then Optimise_Code16() Else Optimise_Code14()
        End Select
    End Sub

    Private Sub Month_April()
        MonthLedgerVouchers(4)
    End Sub
    Private Sub Month_May()
        MonthLedgerVouchers(5)
    End Sub
    Private Sub Month_June()
        MonthLedgerVouchers(6)
    End Sub
    Private Sub Month_July()
        MonthLedgerVouchers(7)
    End Sub
    Private Sub Month_Aug()
        MonthLedgerVouchers(8)
    End Sub
    Private Sub Month_Sep()
        MonthLedgerVouchers(9)
    End Sub
    Private Sub Month_Oct()
        MonthLedgerVouchers(10)
    End Sub
    Private Sub Month_Nov()
        MonthLedgerVouchers(11)
    End Sub
    Private Sub Month_Dec()
        MonthLedgerVouchers(12)
    End Sub
    Private Sub Month_Jan()
        MonthLedgerVouchers(1)
    End Sub
    Private Sub Month_Feb()
        MonthLedgerVouchers(2)
    End Sub
    Private Sub Month_Mar()
        MonthLedgerVouchers(3)
    End Sub


End Class
