' Handles the ledger-filter part of the DayBook_Ledger form in a workbook add-in. Event handlers
' keep the voucher-type and ledger check lists consistent and switch between an exact-name picker
' and a text-pattern box, depending on the chosen filter. Choosing a name in Cbo_LedgerName ticks
' and selects the matching Chk_SelectLedger entry, which raises that list's handler to copy the
' name into Txt_LedgerName and the shared Ledger field. LoadGroup fetches group names as XML
' through Response_TallyRequest and fills ComboBox1, while EmpRow separately strips blank rows
' from the active sheet and saves the workbook.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Drawing
Imports System.Management
Imports System.Windows.Forms

Partial Public Class DayBook_Ledger
    Inherits System.Windows.Forms.Form

#Region "Functionsssssssssssssssssssssssssss"
    Private Sub EmpRow()
        Try
            StartPrB()
            ' Last used row is the used range's first row plus its row count minus one: a range
            ' starting at row 3 with 10 rows gives 12.
            Dim n As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            ' Walking bottom-up means a deletion only shifts rows already visited.
            For empty_row = n To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(empty_row)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(empty_row).entirerow.delete()
                End If
            Next

            ' Alerts are turned off so Save raises no prompt, and they are turned back on in both
            ' the success and the error path.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
        Catch ex As Exception
            ' Any failure skips the save but still restores alerts and closes the progress bar.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
        End Try
    End Sub
    ''' <summary>
    ''' Item 0 is an exclusive choice: checking it unchecks every other item, and checking any other
    ''' item unchecks item 0. Unchecking an item changes nothing else, so the nested ItemCheck
    ''' events raised by SetItemChecked stop after one level.
    ''' </summary>
    Private Sub Chk_VoucherType_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles Chk_VoucherType.ItemCheck
        If e.NewValue = CheckState.Checked Then
            If e.Index = 0 Then
                Dim i As Integer
                For i = 1 To Chk_VoucherType.Items.Count - 1
                    Chk_VoucherType.SetItemChecked(i, False)
                Next
            Else
                Chk_VoucherType.SetItemChecked(0, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps a 1-based column number to letters. For example, 27 becomes 26, giving Chr(1+64) and
    ''' Chr(0+65), which is "AA". Likewise, 702 becomes 701, giving Chr(26+64) and Chr(25+65), which
    ''' is "ZZ". Numbers outside 1 to 702 return "-".
    ''' </summary>
    Private Function ConvertToLetter(num As Integer) As String
        num = num - 1
        If num < 0 Or num >= 702 Then
            Return "-"
        Else
            If num < 26 Then
                Return Chr(num + 65)
            Else
                Return Chr(num \ 26 + 64) + Chr(num Mod 26 + 65)
            End If
        End If
    End Function
    ''' <summary>
    ''' Release errors are swallowed, and GC.Collect runs in either case.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            System.GC.Collect()
        End Try
    End Sub
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            ' Every entry whose text matches is ticked and selected. Errors, such as having no
            ' selection, are ignored.
            Dim aa As String = Cbo_LedgerName.SelectedItem.ToString
            For i As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                If aa = Chk_SelectLedger.Items(i).ToString Then
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Chk_SelectLedger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_SelectLedger.SelectedIndexChanged
        Txt_LedgerName.Text = Chk_SelectLedger.SelectedItem.ToString
        Ledger = Txt_LedgerName.Text
    End Sub

    Private Sub Cbo_Filter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Filter.SelectedIndexChanged
        ' "Equals" and "Not Equals" show Grp_Equal and focus the name picker. The six pattern
        ' filters show Grp_Contains and focus the text box. Any other text leaves visibility
        ' unchanged.
        If Cbo_Filter.SelectedItem.ToString = "Equals" Then
            Grp_Contains.Visible = False
            Grp_Equal.Visible = True
            Cbo_LedgerName.Focus()
        ElseIf Cbo_Filter.SelectedItem.ToString = "Containing" Then
            Grp_Contains.Visible = True
            Grp_Equal.Visible = False
            Txt_ContainOption.Focus()

        ElseIf Cbo_Filter.SelectedItem.ToString = "Starting With" Then
            Grp_Contains.Visible = True
            Grp_Equal.Visible = False
            Txt_ContainOption.Focus()
        ElseIf Cbo_Filter.SelectedItem.ToString = "Ending With" Then
            Grp_Contains.Visible = True
            Grp_Equal.Visible = False
            Txt_ContainOption.Focus()
        ElseIf Cbo_Filter.SelectedItem.ToString = "Not Equals" Then
            Grp_Contains.Visible = False
            Grp_Equal.Visible = True
            Cbo_LedgerName.Focus()
        ElseIf Cbo_Filter.SelectedItem.ToString = "Not Containing" Then
            Grp_Contains.Visible = True
            Grp_Equal.Visible = False
            Txt_ContainOption.Focus()
        ElseIf Cbo_Filter.SelectedItem.ToString = "Not Starting With" Then
            Grp_Contains.Visible = True
            Grp_Equal.Visible = False
            Txt_ContainOption.Focus()
        ElseIf Cbo_Filter.SelectedItem.ToString = "Not Ending With" Then
            Grp_Contains.Visible = True
            Grp_Equal.Visible = False
            Txt_ContainOption.Focus()
        End If
    End Sub

    Public Sub LoadGroup()
        StartProgressBar2()
        Dim TallyResponse As String = Nothing
        RequestXML = Nothing
        Try
            ' Asks for the "List of Accounts" report exported as XML. The request is stored in the
            ' shared RequestXML field, because Response_TallyRequest takes no argument.
            RequestXML = "<ENVELOPE>" &
                            "<HEADER>" &
                                "<VERSION>1</VERSION>" &
                                "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                "<TYPE>Data</TYPE>" &
                                "<ID>List of Accounts</ID>" &
                            "</HEADER>" &
                            "<BODY>" &
                                "<DESC>" &
                                    "<STATICVARIABLES>" &
                                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                    "</STATICVARIABLES>" &
                                    "<TDL>" &
                                        "<TDLMESSAGE>" &
                                            "<REPORT NAME=""List of Accounts"" ISMODIFY=""Yes"">" &
                                            "</REPORT>" &
                                        "</TDLMESSAGE>" &
                                    "</TDL>" &
                                "</DESC>" &
                            "</BODY>" &
                        "</ENVELOPE>"
            TallyResponse = Nothing
            TallyResponse = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' In VB, an empty string also equals Nothing, so both cases end quietly with no message.
        If TallyResponse = Nothing Then
            EndProgressBar()
            Exit Sub
        End If
        Try
            ' Removes encoded CR/LF entities from the response text before it is parsed.
            TallyResponse = TallyResponse.Replace("&#13;&#10;", "")
        Catch ex As Exception
        End Try

        Try
            Dim TallResp As New XmlDocument()
            Try
                ' If direct parsing fails, the text is passed to GetNewXMLFile and the document is
                ' loaded from test_Db.XML under pfFolderPath instead.
                TallResp.Load(New StringReader(TallyResponse))
            Catch tx_ex As Exception
                GetNewXMLFile(TallyResponse)
                TallResp.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            ' Only the NAME.LIST nodes under each GROUP's LANGUAGENAME.LIST are read, and each
            ' contributes its first NAME child. The shared LedgerName field is left holding the
            ' last name added.
            Dim colllist As XmlNodeList = TallResp.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/GROUP/LANGUAGENAME.LIST/NAME.LIST")
            ComboBox1.Items.Clear()
            For Each x As XmlNode In colllist
                Dim ledge As XmlNode
                ledge = x.SelectSingleNode("NAME")
                LedgerName = ledge.InnerText
                ' Items are cleared before the loop, so each load lists every name once.
                ComboBox1.Items.Add(LedgerName)
            Next
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Re-running LoadGroup repeats the request and rebuilds ComboBox1.
    ''' </summary>
    Private Sub Btn_LoadGroup_Click(sender As Object, e As EventArgs) Handles Btn_LoadGroup.Click
        LoadGroup()
    End Sub
#End Region

End Class
