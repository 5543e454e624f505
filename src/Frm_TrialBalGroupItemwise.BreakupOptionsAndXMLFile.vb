' Option handlers and Excel helpers for the grouped or itemwise trial balance form. Radio-button
' and checkbox handlers keep the breakup and display options consistent with each other. The
' breakup combo box swaps between two group boxes and fills a month-range list for the chosen
' period. The worksheet helpers work on the active sheet of the add-in's Excel application: they
' add Parent and PrimaryGroup lookup columns and delete columns that hold only a header. Other
' helpers strip UDF lines from an XML string into a file, turn month numbers into names, and
' release COM objects.
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Net.Mail
Imports EXCEL = Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.IO
Imports System.Xml
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_PF.Main1

Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so that the Handles clauses on the handlers below can
    ''' bind to their events.
    ''' </summary>
    Friend WithEvents Rb_Grouped As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_ShowNetTrans As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ShowOpBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ShowClBal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ShowTrans As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ShowAllAcs As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_ItemWise As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Summary As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_ShowPerc As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox

    Private Sub Add_ParentAndPrimaryGroup4PeriodWise()
        Dim LastRow As Integer
        ' The row count is read before the two columns are inserted, and inserting columns does
        ' not change it. It sets how far down the formulas are filled.
        LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
        ' Inserting twice at column B pushes the existing column B and everything after it two
        ' places right. This leaves B and C empty for the new Parent and PrimaryGroup columns.
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"

        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        ' Looks up the column A value, since RC[-1] from column B is column A. The table on sheet
        ' Deleted_ShtName1 runs from row 2 to row LedgersCnt over columns 1 to 3, and it returns
        ' column 2 on an exact match. For example, LedgersCnt = 50 gives the range R2C1:R50C3.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
        ' RC[-2] from column C is again column A. The third table column gives the primary group.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()

        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LastRow & ""))
        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LastRow & "").Select()

        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        ' Pasting the results back as values removes the formulas' dependence on the lookup sheet,
        ' so that sheet can change or be removed afterwards.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = 0
        ' Ledgers with no match in the table show #N/A, and those cells are blanked.
        Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
           :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
           ReplaceFormat:=False)
        ' A VLOOKUP that hits an empty table cell returns 0. Because LookAt is xlWhole, only cells
        ' that are exactly 0 are cleared, and values that merely contain a zero are left alone.
        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder _
            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
            ReplaceFormat:=False)

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
    End Sub

    Private Sub Rb_ItemWise_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_ItemWise.CheckedChanged
        If Rb_ItemWise.Checked = True Then
            ' Itemwise output has no details/summary choice, so both options are hidden and both
            ' are cleared.
            Rb_Details.Visible = False
            Rb_Summary.Visible = False
            Rb_Details.Checked = False
            Rb_Summary.Checked = False
            Label2.Visible = False
        End If
    End Sub

    Private Sub Rb_Grouped_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Grouped.CheckedChanged
        If Rb_Grouped.Checked = True Then
            Rb_Details.Visible = True
            Rb_Summary.Visible = True
            ' Switching back to grouped makes Details the default choice.
            Rb_Details.Checked = True
            Rb_Summary.Checked = False
            Label2.Visible = True
        End If
    End Sub

    Private Sub Chk_ShowTrans_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ShowTrans.CheckedChanged
        If Chk_ShowTrans.Checked = True Then
            ' This handler and the Chk_ShowNetTrans handler set each other's Checked state. The
            ' exchange stops because CheckedChanged fires only when the value actually changes.
            ' Unchecking net transactions does not clear Chk_ShowTrans.
            Chk_ShowNetTrans.Checked = True
        ElseIf Chk_ShowTrans.Checked = False Then
            Chk_ShowNetTrans.Checked = False
        End If

    End Sub

    Private Sub Chk_ShowNetTrans_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ShowNetTrans.CheckedChanged
        If Chk_ShowNetTrans.Checked = True Then
            Chk_ShowTrans.Checked = True
            ' Net transactions and percentages are kept apart here: checking net transactions
            ' clears the percentage option.
            Chk_ShowPerc.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Maps only the two-digit strings "01" to "12". Any other input, such as "1" or "13", is
    ''' returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function

    Private Sub GetNewXMLFile(XmlStr As String)
        Try

            Try
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    ' Errors while deleting are ignored. If the old file cannot be removed,
                    ' WriteAllLines below still tries to overwrite it.
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Dim arrXmlStr As String()
            ' vbCrLf is listed first, so a CR LF pair is matched as one separator instead of
            ' leaving an empty line between CR and LF.
            arrXmlStr = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim list_xml1 As List(Of String) = New List(Of String)(arrXmlStr)
            ' The loop walks backwards so that RemoveAt does not shift the lines that are still to
            ' be checked.
            For i As Integer = list_xml1.Count - 1 To 0 Step -1
                ' The whole line is dropped, so any other markup on the same line as a UDF tag is
                ' lost too.
                If list_xml1(i).Contains("<UDF:") = True Or list_xml1(i).Contains("</UDF:") = True Then
                    list_xml1.RemoveAt(i)
                End If
            Next

            ' Every failure in this method is swallowed. The caller gets no signal if the file is
            ' missing or incomplete.
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", list_xml1)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so clearing it changes only the local copy and not the caller's
            ' variable.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Because it sits in Finally, the collection runs whether or not the release throws.
            GC.Collect()
        End Try
    End Sub

    Private Sub Cbo_Breakup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Breakup.SelectedIndexChanged
        ' Yearly uses GroupBox6 and needs no month list. The other three periods show GroupBox4
        ' and rebuild Cbo_MonthList.
        If Cbo_Breakup.SelectedItem.ToString = "Yearly" Then
            Try
                GroupBox6.Visible = True
                GroupBox4.Visible = False
            Catch ex As Exception

            End Try
        ElseIf Cbo_Breakup.SelectedItem.ToString = "Half Yearly" Then
            Try
                GroupBox4.Visible = True
                GroupBox6.Visible = False
            Catch ex As Exception

            End Try
            Try
                ' Clearing the list first stops entries left over from an earlier breakup choice.
                Cbo_MonthList.Items.Clear()

                Cbo_MonthList.Items.Add("All")
                ' The ranges follow a financial year that starts in April.
                Cbo_MonthList.Items.Add("Apr-Sep")
                Cbo_MonthList.Items.Add("Oct-Mar")

                ' Index 0 selects "All".
                Cbo_MonthList.SelectedIndex = 0
            Catch ex As Exception

            End Try
        ElseIf Cbo_Breakup.SelectedItem.ToString = "Quarterly" Then
            Try
                GroupBox4.Visible = True
                GroupBox6.Visible = False
            Catch ex As Exception

            End Try
            Try
                Cbo_MonthList.Items.Clear()

                Cbo_MonthList.Items.Add("All")
                Cbo_MonthList.Items.Add("Apr-Jun")
                Cbo_MonthList.Items.Add("Jul-Sep")
                Cbo_MonthList.Items.Add("Oct-Dec")
                Cbo_MonthList.Items.Add("Jan-Mar")

                Cbo_MonthList.SelectedIndex = 0
            Catch ex As Exception

            End Try
        ElseIf Cbo_Breakup.SelectedItem.ToString = "Monthly" Then
            Try
                GroupBox4.Visible = True
                GroupBox6.Visible = False
            Catch ex As Exception

            End Try
            Try
                Cbo_MonthList.Items.Clear()

                Cbo_MonthList.Items.Add("All")
                Cbo_MonthList.Items.Add("April")
                Cbo_MonthList.Items.Add("May")
                Cbo_MonthList.Items.Add("June")
                Cbo_MonthList.Items.Add("July")
                Cbo_MonthList.Items.Add("August")
                Cbo_MonthList.Items.Add("September")
                Cbo_MonthList.Items.Add("October")
                Cbo_MonthList.Items.Add("November")
                Cbo_MonthList.Items.Add("December")
                Cbo_MonthList.Items.Add("January")
                Cbo_MonthList.Items.Add("February")
                Cbo_MonthList.Items.Add("March")

                Cbo_MonthList.SelectedIndex = 0
            Catch ex As Exception

            End Try
        End If

        Try
            If Cbo_Breakup.SelectedItem.ToString = "Half Yearly" Then
                Chk_Trendlines.Visible = True
                ' Period-wise breakups reset the start year to FinYear. Choosing Yearly leaves
                ' Txt_StartYear unchanged.
                Txt_StartYear.Text = FinYear
                Lbl_Note.Visible = True
                Lbl_NoteDetails.Visible = True
            ElseIf Cbo_Breakup.SelectedItem.ToString = "Quarterly" Then
                Chk_Trendlines.Visible = True
                Txt_StartYear.Text = FinYear
                Lbl_Note.Visible = True
                Lbl_NoteDetails.Visible = True
            ElseIf Cbo_Breakup.SelectedItem.ToString = "Monthly" Then
                Chk_Trendlines.Visible = True
                Txt_StartYear.Text = FinYear
                Lbl_Note.Visible = True
                Lbl_NoteDetails.Visible = True
            ElseIf Cbo_Breakup.SelectedItem.ToString = "Yearly" Then
                Chk_Trendlines.Visible = False
                Lbl_Note.Visible = False
                Lbl_NoteDetails.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked Then
            ' Order matters here. Checking Chk_ShowTrans also checks Chk_ShowNetTrans, and that
            ' clears Chk_ShowPerc. Chk_ShowPerc is set last, so it ends up checked.
            Chk_ShowOpBal.Checked = True
            Chk_ShowClBal.Checked = True
            Chk_ShowTrans.Checked = True
            Chk_ShowAllAcs.Checked = True
            Chk_ShowNetTrans.Checked = True
            Chk_ShowPerc.Checked = True
        Else
            Chk_ShowOpBal.Checked = False
            Chk_ShowClBal.Checked = False
            Chk_ShowTrans.Checked = False
            Chk_ShowAllAcs.Checked = False
            Chk_ShowNetTrans.Checked = False
            Chk_ShowPerc.Checked = False
        End If
    End Sub

    Private Sub EmpCol()
        Try
            Dim column As Long
            Dim lastColumn As Long
            lastColumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' The loop runs from right to left so that deleting a column does not shift the
            ' columns still to be checked.
            For column = lastColumn To 1 Step -1
                ' A non-blank count of 1 with a value in row 1 means the column holds only its
                ' header. Fully empty columns have a count of 0 and are kept.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(column)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, column).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(column).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
