' Collects up to eight filter rows on the day book filter form into one condition string with
' $-prefixed field names, and fills the group drop-down with names read over ODBC through a
' temporary Excel sheet. The OK handler builds one clause per row whose operator box has text,
' joins the clauses, strips the connector left dangling at the end and stores the result in Qry
' before closing the form. LoadGroup opens an ADO connection, pours the recordset into a
' QueryTable on a new worksheet, copies the names column through the clipboard into Cbo_Group and
' deletes the sheet. Excel screen updating and alerts are off while that sheet is in use and are
' turned back on when LoadGroup exits. GetNewXMLFile rewrites a fixed XML file without its UDF-tag
' lines.
Imports System.Xml
Imports System.IO
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the query from rows 1 to 8, and a row counts only when its CboFilterN has text. A row
    ''' yields "$" + field + operator + value, with the value bare for AMOUNT and in double quotes
    ''' otherwise, then AND or OR from that row's option buttons. Example: AMOUNT, &gt;, 500 with
    ''' AND checked gives "$AMOUNT &gt; 500 AND " (the unset connector adds empty text and a
    ''' trailing space); PARTY, =, ABC with OR gives "$PARTY = "ABC" OR ".
    ''' </summary>
    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        Dim Filter1 As String = Nothing
        Dim Filter2 As String = Nothing
        Dim Filter3 As String = Nothing
        Dim Filter4 As String = Nothing
        Dim Filter5 As String = Nothing
        Dim Filter6 As String = Nothing
        Dim Filter7 As String = Nothing
        Dim Filter8 As String = Nothing
        Dim Str_Filter As String = Nothing
        ' Iteration 9 has an empty case, so only eight rows are read; the loop and Select only
        ' choose which row's controls to read, and each case's locals are scoped to that case.
        For i As Integer = 1 To 9
            Select Case i
                Case 1
                    Dim Op As String = Nothing
                    Dim OP1 As String = Nothing
                    If Not CboFilter1.Text = Nothing Then
                        Dim Field As String = CboField1.Text
                        Dim fltr As String = CboFilter1.Text
                        Dim Va As String = CboValue1.Text
                        Dim April As String = Nothing
                        Dim May As String = Nothing
                        ' At most one of April and May is set, because ElseIf stops at the first
                        ' checked option; with neither checked the clause ends with no connector.
                        If OptAnd1.Checked = True Then
                            April = "AND"
                        ElseIf OptOr1.Checked = True Then
                            May = "OR"
                        End If
                        ' The AMOUNT test reads SelectedItem, while the text placed in the clause
                        ' comes from CboField1.Text.
                        If CboField1.SelectedItem.ToString = "AMOUNT" Then
                            Filter1 = "$" & Field & " " & fltr & " " & Va & " " & April & " " & May
                        Else
                            Filter1 = "$" & Field & " " & fltr & " " & """" & Va & """" & " " & April & " " & May
                        End If

                    End If
                Case 2
                    ' Same steps as row 1 for the second row's controls; declaring the locals
                    ' before the emptiness check makes no difference to the result.
                    Dim Field As String = Nothing
                    Dim fltr As String = Nothing
                    Dim Va As String = Nothing
                    Dim April As String = Nothing
                    Dim May As String = Nothing
                    If Not CboFilter2.Text = Nothing Then
                        If OptAnd2.Checked = True Then
                            April = "AND"
                        ElseIf OptOr2.Checked = True Then
                            May = "OR"
                        End If
                        Field = CboField2.Text
                        fltr = CboFilter2.Text
                        Va = CboValue2.Text
                        If CboField2.SelectedItem.ToString = "AMOUNT" Then
                            Filter2 = "$" & Field & " " & fltr & " " & Va & " " & April & " " & May
                        Else
                            Filter2 = "$" & Field & " " & fltr & " " & """" & Va & """" & " " & April & " " & May
                        End If

                    End If
                Case 3
                    Dim Field As String = Nothing
                    Dim fltr As String = Nothing
                    Dim Va As String = Nothing
                    Dim April As String = Nothing
                    Dim May As String = Nothing
                    If Not CboFilter3.Text = Nothing Then
                        If OptAnd3.Checked = True Then
                            April = "AND"
                        ElseIf OptOr3.Checked = True Then
                            May = "OR"
                        End If
                        Field = CboField3.Text
                        fltr = CboFilter3.Text
                        Va = CboValue3.Text
                        If CboField3.SelectedItem.ToString = "AMOUNT" Then
                            Filter3 = "$" & Field & " " & fltr & " " & Va & " " & April & " " & May
                        Else
                            Filter3 = "$" & Field & " " & fltr & " " & """" & Va & """" & " " & April & " " & May
                        End If

                    End If
                Case 4
                    ' Rows 4 to 8 repeat the row 2 logic with their own numbered controls.
                    If Not CboFilter4.Text = Nothing Then
                        Dim Field As String = Nothing
                        Dim fltr As String = Nothing
                        Dim Va As String = Nothing
                        Dim April As String = Nothing
                        Dim May As String = Nothing
                        If OptAnd4.Checked = True Then
                            April = "AND"
                        ElseIf OptOr4.Checked = True Then
                            May = "OR"
                        End If
                        Field = CboField4.Text
                        fltr = CboFilter4.Text
                        Va = CboValue4.Text
                        If CboField4.SelectedItem.ToString = "AMOUNT" Then
                            Filter4 = "$" & Field & " " & fltr & " " & Va & " " & April & " " & May
                        Else
                            Filter4 = "$" & Field & " " & fltr & " " & """" & Va & """" & " " & April & " " & May
                        End If

                    End If
                Case 5
                    If Not CboFilter5.Text = Nothing Then
                        Dim Field As String = Nothing
                        Dim fltr As String = Nothing
                        Dim Va As String = Nothing
                        Dim April As String = Nothing
                        Dim May As String = Nothing
                        If OptAnd5.Checked = True Then
                            April = "AND"
                        ElseIf OptOr5.Checked = True Then
                            May = "OR"
                        End If
                        Field = CboField5.Text
                        fltr = CboFilter5.Text
                        Va = CboValue5.Text
                        If CboField5.SelectedItem.ToString = "AMOUNT" Then
                            Filter5 = "$" & Field & " " & fltr & " " & Va & " " & April & " " & May
                        Else
                            Filter5 = "$" & Field & " " & fltr & " " & """" & Va & """" & " " & April & " " & May
                        End If

                    End If
                Case 6
                    If Not CboFilter6.Text = Nothing Then
                        Dim Field As String = Nothing
                        Dim fltr As String = Nothing
                        Dim Va As String = Nothing
                        Dim April As String = Nothing
                        Dim May As String = Nothing
                        If OptAnd6.Checked = True Then
                            April = "AND"
                        ElseIf OptOr6.Checked = True Then
                            May = "OR"
                        End If
                        Field = CboField6.Text
                        fltr = CboFilter6.Text
                        Va = CboValue6.Text
                        If CboField6.SelectedItem.ToString = "AMOUNT" Then
                            Filter6 = "$" & Field & " " & fltr & " " & Va & " " & April & " " & May
                        Else
                            Filter6 = "$" & Field & " " & fltr & " " & """" & Va & """" & " " & April & " " & May
                        End If

                    End If
                Case 7
                    If Not CboFilter7.Text = Nothing Then
                        Dim Field As String = Nothing
                        Dim fltr As String = Nothing
                        Dim Va As String = Nothing
                        Dim April As String = Nothing
                        Dim May As String = Nothing
                        If OptAnd7.Checked = True Then
                            April = "AND"
                        ElseIf OptOr7.Checked = True Then
                            May = "OR"
                        End If
                        Field = CboField7.Text
                        fltr = CboFilter7.Text
                        Va = CboValue7.Text
                        If CboField7.SelectedItem.ToString = "AMOUNT" Then
                            Filter7 = "$" & Field & " " & fltr & " " & Va & " " & April & " " & May
                        Else
                            Filter7 = "$" & Field & " " & fltr & " " & """" & Va & """" & " " & April & " " & May
                        End If

                    End If
                Case 8
                    If Not CboFilter8.Text = Nothing Then
                        Dim Field As String = Nothing
                        Dim fltr As String = Nothing
                        Dim Va As String = Nothing
                        Dim April As String = Nothing
                        Dim May As String = Nothing
                        If OptAnd8.Checked = True Then
                            April = "AND"
                        ElseIf OptOr8.Checked = True Then
                            May = "OR"
                        End If
                        Field = CboField8.Text
                        fltr = CboFilter8.Text
                        Va = CboValue8.Text
                        If CboField8.SelectedItem.ToString = "AMOUNT" Then
                            Filter8 = "$" & Field & " " & fltr & " " & Va & " " & April & " " & May
                        Else
                            Filter8 = "$" & Field & " " & fltr & " " & """" & Va & """" & " " & April & " " & May
                        End If

                    End If
                Case 9
            End Select
        Next
        ' Skipped rows leave their FilterN as Nothing, which VB concatenates as empty text, so
        ' blank rows only add extra spaces between the filled clauses.
        Str_Filter = Filter1 & " " & Filter2 & " " & Filter3 & " " & Filter4 & " " & Filter5 & " " & Filter6 & " " & Filter7 & " " & Filter8
        If Str_Filter IsNot Nothing Then
            ' Only trailing spaces are trimmed; the extra spaces inside stay. When every row is
            ' blank the joined spaces trim to an empty string, and Qry is set to that.
            Str_Filter = Str_Filter.TrimEnd(" ")
            ' The last filled row's connector has nothing after it, so it is cut off; each row
            ' carries at most one connector. Example: "$AMOUNT > 500 AND  $PARTY = "ABC" OR"
            ' becomes "$AMOUNT > 500 AND  $PARTY = "ABC"".
            If Str_Filter.EndsWith(" OR") Then Str_Filter = Str_Filter.Substring(0, Str_Filter.Length - 3).TrimEnd(" ")
            If Str_Filter.EndsWith(" AND") Then Str_Filter = Str_Filter.Substring(0, Str_Filter.Length - 4).TrimEnd(" ")
            ' Qry is assigned only here, so closing the form any other way leaves its earlier
            ' value in place.
            Qry = Str_Filter
        Else
            Str_Filter = Nothing
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the form without touching Qry.
    ''' </summary>
    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub buttonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Writes test_Db.XML under pfFolderPath\WINCER\T_CAAT from XmlStr, leaving out every line that
    ''' holds an opening or closing UDF: tag; the whole line is dropped, so other content on the
    ''' same line goes too. Every error is swallowed, so nothing signals a failed write.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' The delete has its own handler so a failed delete does not stop the write, which
                ' overwrites the file in any case.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf comes first in the separator list so a CR LF pair counts as one break instead
            ' of leaving an empty line; a lone LF or CR also ends a line.
            Dim txt1 = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lines = New List(Of String)(txt1)
            ' Walks backwards so RemoveAt does not shift the indices still to be visited.
            For i = lines.Count - 1 To 0 Step -1
                If lines(i).Contains("<UDF:") Or lines(i).Contains("</UDF:") Then
                    lines.RemoveAt(i)
                End If
            Next
            ' WriteAllLines ends every line, the last included, with a newline.
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", lines)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills Cbo_Group with a placeholder at index 0 followed by each name from the Groups table.
    ''' The names travel through Excel: the recordset is poured into a QueryTable on a temporary
    ''' sheet, the column below the header is copied to the clipboard, and the clipboard text is
    ''' split into lines. A failure before the sheet exists shows a message and leaves only the
    ''' placeholder.
    ''' </summary>
    Private Sub LoadGroup()
        ' Off so the temporary sheet and its deletion are not drawn and the delete asks for no
        ' confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_Group.Items.Clear()
        Cbo_Group.Items.Add("--Please Select Group Name--")
        Dim cnn As Object = Nothing
        Try
            Dim strFields As String = Nothing
            Dim strTables As String = Nothing
            strFields = "$Name as [Name]"
            strTables = "Groups"

            STartProgressBar()
            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim xlRst As Object = Nothing
            Dim currentEnvironment As Integer
            ' IntPtr.Size gives the process bitness, 4 bytes for 32-bit and 8 for 64-bit, and each
            ' picks the DSN registered for that bitness.
            If (IntPtr.Size = 4) Then

                Try
                    cnn = CreateObject("ADODB.Connection")
                    ' A failed connect is reported as the data source program not running or
                    ' having no company selected.
                    cnn.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            ElseIf (IntPtr.Size = 8) Then

                Try
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            End If
            currentEnvironment = 1
            Try
                xlRst = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor; Open's 1 and 3 are adOpenKeyset and
                ' adLockOptimistic. The query text becomes "Select $Name as [Name] from  Groups".
                xlRst.CursorLocation = 3
                xlRst.Open("Select " & strFields & " from  " & strTables & "" & "", cnn, 1, 3)

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim TmpSheet As Object = Nothing
            Try
                ' Sheets.Add inserts the new sheet and makes it active, which is why the following
                ' lines can work through ActiveSheet.
                TmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' The cleanup below deletes the sheet through the reference kept when it was
                    ' added. A failed rename is ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch ex As Exception

                End Try
                ' The QueryTable writes the recordset, header row first, from A1 of the new sheet;
                ' Refresh performs the fetch, after which the connection is no longer needed.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=xlRst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                qt.Refresh()
                cnn.Close()
                ' Clearing cnn after closing it keeps the Finally block from closing it again.
                cnn = Nothing
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the header row from A1 to the last contiguous filled cell and removes
                ' every $ from it; A1 is then overwritten with Name.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                strFields = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                ' From A2 down to the last contiguous filled cell lies the list of names without
                ' its header.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' Excel puts the copied cells on the clipboard as text, one cell per line.
                Dim clipText As String = Clipboard.GetText()
                Try
                    ' All double quotes are removed, and Trim drops the final line break so the
                    ' last split item is not empty.
                    clipText = clipText.Replace("""", "").Trim
                Catch ex As Exception

                End Try
                ' Each line becomes one combo item after the placeholder, in sheet order.
                Dim strs As String() = clipText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                For Each word As String In strs
                    Cbo_Group.Items.Add(word)
                Next
                ' The temp sheet is selected first because the delete acts on whatever sheets are
                ' selected in the active window; with alerts off, Excel deletes without asking.
                TmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                EndProgressBar()
                ' Index 0 is the placeholder, so no group is chosen at first.
                Cbo_Group.SelectedIndex = 0
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                ' After a failure the temp sheet is deleted directly through TmpSheet and the
                ' error text is shown.
                If TmpSheet IsNot Nothing Then TmpSheet.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' Errors outside the inner blocks end the method without a message.
            EndProgressBar()
        Finally
            ' Runs on the early exits too, so a failed query leaves no open connection and Excel
            ' gets its screen updating and alerts back.
            If cnn IsNot Nothing AndAlso cnn.State <> 0 Then cnn.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
