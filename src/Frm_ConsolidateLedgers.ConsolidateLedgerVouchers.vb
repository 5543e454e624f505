Imports System.Data.Odbc
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The ledgers ticked on the list that the Group, Ledger or Containing choice shows.
    ''' </summary>
    Private Function SelectedLedgers() As ArrayList
        Dim Ledgers As New ArrayList
        If Rb_Group.Checked Then
            Ledgers.AddRange(Chk_Grpledger.CheckedItems)
        ElseIf Rb_Containing.Checked Then
            Ledgers.AddRange(Chk_Containing.CheckedItems)
        Else
            Ledgers.AddRange(Chk_SelectLedger.CheckedItems)
        End If
        Return Ledgers
    End Function

    ''' <summary>
    ''' Asks the company in Active_CompanyName for the Ledger Vouchers report of one ledger between
    ''' the input dates, narration included, and returns its lines as date, corresponding ledger,
    ''' voucher type, number, debit, credit and narration. With specific voucher types chosen,
    ''' only lines of the ticked types are kept.
    ''' </summary>
    Private Function LedgerVoucherLines(ByVal LedName As String) As List(Of String())
        RequestXML = "<ENVELOPE>" &
                "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER>" &
                "<BODY><DESC>" &
                "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                "<SVCURRENTCOMPANY>" & System.Security.SecurityElement.Escape(Active_CompanyName) & "</SVCURRENTCOMPANY>" &
                "<LEDGERNAME>" & System.Security.SecurityElement.Escape(LedName) & "</LEDGERNAME></STATICVARIABLES>" &
                "<TDL><TDLMESSAGE>" &
                "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" &
                "<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                "<ADD> SET: SVFROMDATE :""" & Input_StrDate.Value.Day & "/" & Input_StrDate.Value.Month & "/" & Input_StrDate.Value.Year & """</ADD>" &
                "<ADD> SET: SVTODATE :""" & Input_EndDate.Value.Day & "/" & Input_EndDate.Value.Month & "/" & Input_EndDate.Value.Year & """</ADD>" &
                "<ADD> SET:ExplodeNarrFlag :Yes</ADD>" &
                "</REPORT>" &
                "</TDLMESSAGE></TDL>" &
                "</DESC></BODY>" &
                "</ENVELOPE>"
        Dim Reply As String = Response_TallyRequest()
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        Dim Lines As New List(Of String())
        If Reply = Nothing Then Return Lines
        Reply = Regex.Replace(Reply, "&#13;&#10;|&#10;|&#13;|&#4;", " ").Replace(ChrW(5), " ")
        Dim xd As New XmlDocument
        Try
            xd.Load(New IO.StringReader(Reply))
        Catch ex As Exception
            GetNewXMLFile(Reply)
            xd.Load(pfFolderPath & "\Fabrikam\T_CAAT\test_Db.XML")
        End Try
        Dim Vals() As String = Nothing
        For Each Node As XmlNode In xd.DocumentElement.ChildNodes
            If Node.NodeType <> XmlNodeType.Element Then Continue For
            Dim Txt As String = Node.InnerText.Trim()
            Select Case Node.Name
                Case "DSPVCHDATE"
                    Vals = New String(6) {}
                    Vals(0) = Txt
                    Lines.Add(Vals)
                Case "DSPVCHLEDACCOUNT"
                    If Vals IsNot Nothing Then Vals(1) = Txt
                Case "DSPVCHTYPE"
                    If Vals IsNot Nothing Then Vals(2) = Txt
                Case "DSPEXPLVCHNUMBER"
                    ' The number comes as "(No. : 12)"; only the 12 is kept.
                    If Vals IsNot Nothing Then Vals(3) = Regex.Replace(Txt, "^\(\s*No\.\s*:\s*|\)$", "").Trim()
                Case "DSPVCHDRAMT"
                    If Vals IsNot Nothing Then Vals(4) = Txt.Replace("-", "")
                Case "DSPVCHCRAMT"
                    If Vals IsNot Nothing Then Vals(5) = Txt.Replace("-", "")
                Case "VCHLEDNARREXPLOSION"
                    If Vals IsNot Nothing Then Vals(6) = Txt
            End Select
        Next
        If Rb_Ext_Select.Checked Then Lines.RemoveAll(Function(l) Not Chk_Ext_VchType.CheckedItems.Contains(l(2)))
        Return Lines
    End Function

    ''' <summary>
    ''' Parent and primary group of every ledger of the open company, read over ODBC when either
    ''' group column is asked for.
    ''' </summary>
    Private Function LedgerGroups() As Dictionary(Of String, String())
        Dim Groups As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        If Not (Chk_Ext_Parent.Checked Or Chk_Ext_PriGrp.Checked) Then Return Groups
        Try
            Using conn As New OdbcConnection("DSN=" & If(IntPtr.Size = 8, tconnectionstr, tconnectionstr1) & ";")
                conn.Open()
                Using Cmd As New OdbcCommand("Select $Name, $Parent, $_PrimaryGroup from Ledger", conn)
                    Using Rdr As OdbcDataReader = Cmd.ExecuteReader()
                        While Rdr.Read()
                            Groups(Rdr(0).ToString()) = {Rdr(1).ToString(), Rdr(2).ToString()}
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
        End Try
        Return Groups
    End Function

    ''' <summary>
    ''' Writes the chosen columns of the grid to a new sheet after the active one, named after the
    ''' company number in ShtPrefix, and lists the sheet in AppendSecTblList for the consolidation
    ''' and append steps.
    ''' </summary>
    Private Sub ConsolidateGridToSheet(ByVal Grid As DataGridView, ByVal Cols As List(Of Integer), ByVal ShtName As String)
        Dim RowCnt As Integer = Grid.Rows.Count
        If RowCnt = 0 Then Exit Sub
        Dim Arr(RowCnt, Cols.Count - 1) As Object
        For c As Integer = 0 To Cols.Count - 1
            Arr(0, c) = Grid.Columns(Cols(c)).HeaderText
            For r As Integer = 0 To RowCnt - 1
                Dim v As Object = Grid.Rows(r).Cells(Cols(c)).Value
                Dim Hdr As String = Grid.Columns(Cols(c)).HeaderText
                If v IsNot Nothing AndAlso Hdr = "Date" AndAlso IsDate(v) Then
                    v = CDate(v)
                ElseIf (Hdr = "Debit" Or Hdr = "Credit") Then
                    v = If(v IsNot Nothing AndAlso IsNumeric(v), CDbl(v), 0)
                End If
                Arr(r + 1, c) = v
            Next
        Next
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        ShtName = Regex.Replace(ShtName, "[\\/\?\*\[\]:]", "")
        If ShtName.Length > 28 Then ShtName = ShtName.Substring(0, 28)
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ShtName)
        Catch ex As Exception
        End Try
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Sht.Range("A1").Resize(RowCnt + 1, Cols.Count).Value = Arr
        Sht.Rows(1).Font.Bold = True
        Sht.Tab.ColorIndex = 33
        Sht.Columns.AutoFit()
        Sht.Range("A1").Select()
        AppendSecTblList.Add(Sht.Name)
    End Sub

    ''' <summary>
    ''' Day book vouchers of the selected ledgers for the company in Active_CompanyName: one row per
    ''' voucher line of the ledger (date, ledger, type, number, debit, credit, narration and the
    ''' ledger's groups when asked), on one sheet per company or per ledger.
    ''' </summary>
    Private Sub Consolidate_Ledgers()
        Dim Groups As Dictionary(Of String, String()) = LedgerGroups()
        Dim Cols As New List(Of Integer) From {0, 1, 2, 3, 4, 5, 6}
        If Chk_Ext_Parent.Checked Then Cols.Add(7)
        If Chk_Ext_PriGrp.Checked Then Cols.Add(8)
        For Each Led As Object In SelectedLedgers()
            Dim LedName As String = Led.ToString()
            WINCER_PF.processThread.Show("Extracting " & LedName & " of " & Active_CompanyName & "...Please wait...")
            Dim G() As String = Nothing
            Groups.TryGetValue(LedName, G)
            Try
                For Each l As String() In LedgerVoucherLines(LedName)
                    DGV_DisplayExt.Rows.Add(l(0), LedName, l(2), l(3), l(4), l(5), l(6), If(G Is Nothing, "", G(0)), If(G Is Nothing, "", G(1)))
                Next
            Catch ex As Exception
                Dgv_NoRecordLedger.Rows.Add(LedName)
            End Try
            If Chk_Ledgerwise.Checked Then
                ConsolidateGridToSheet(DGV_DisplayExt, Cols, ShtPrefix & "_" & LedName)
                DGV_DisplayExt.Rows.Clear()
            End If
        Next
        If Not Chk_Ledgerwise.Checked Then ConsolidateGridToSheet(DGV_DisplayExt, Cols, ShtPrefix & "_DayBook")
        WINCER_PF.processThread.Close()
    End Sub

    ''' <summary>
    ''' Ledger vouchers of the selected ledgers for the company in Active_CompanyName: one row per
    ''' voucher with its corresponding ledger, and the parent and primary group of both when asked,
    ''' on one sheet per company or per ledger.
    ''' </summary>
    Private Sub LedgerVouchers()
        Dim Groups As Dictionary(Of String, String()) = LedgerGroups()
        Dim Cols As New List(Of Integer) From {0, 1}
        If Chk_Ext_Parent.Checked Then Cols.Add(7)
        If Chk_Ext_PriGrp.Checked Then Cols.Add(8)
        Cols.Add(2)
        If Chk_Ext_Parent.Checked Then Cols.Add(9)
        If Chk_Ext_PriGrp.Checked Then Cols.Add(10)
        Cols.AddRange({3, 4, 5, 6})
        For Each Led As Object In SelectedLedgers()
            Dim LedName As String = Led.ToString()
            WINCER_PF.processThread.Show("Extracting " & LedName & " of " & Active_CompanyName & "...Please wait...")
            Dim G() As String = Nothing
            Groups.TryGetValue(LedName, G)
            Try
                For Each l As String() In LedgerVoucherLines(LedName)
                    Dim CG() As String = Nothing
                    Groups.TryGetValue(If(l(1), ""), CG)
                    DGV_LedVch_Summary.Rows.Add(l(0), LedName, l(1), l(2), l(3), l(4), l(5),
                        If(G Is Nothing, "", G(0)), If(G Is Nothing, "", G(1)), If(CG Is Nothing, "", CG(0)), If(CG Is Nothing, "", CG(1)))
                Next
            Catch ex As Exception
                Dgv_NoRecordLedger.Rows.Add(LedName)
            End Try
            If Chk_Ledgerwise.Checked Then
                ConsolidateGridToSheet(DGV_LedVch_Summary, Cols, ShtPrefix & "_" & LedName)
                DGV_LedVch_Summary.Rows.Clear()
            End If
        Next
        If Not Chk_Ledgerwise.Checked Then ConsolidateGridToSheet(DGV_LedVch_Summary, Cols, ShtPrefix & "_LedgerVch")
        WINCER_PF.processThread.Close()
    End Sub

End Class
