Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PANValidation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks every value of the chosen column of the active sheet against the chosen pattern
    ''' (PAN, TAN, GSTIN, Aadhaar or the Others format) and writes the chosen fields with a Status
    ''' column, "Valid" or "Invalid", to a new sheet; the Show choice keeps valid rows, invalid
    ''' rows or both. The column's position in gCFOrderFields plus one is its worksheet column,
    ''' as the Others combo reads it.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Dim Kind As String = Nothing
        Dim ColCombo As ComboBox = Nothing
        If RB_PAN.Checked = True Then
            Kind = "PAN" : ColCombo = Cbo_PanField
        ElseIf RB_TAN.Checked = True Then
            Kind = "TAN" : ColCombo = Cbo_TanFields
        ElseIf Rb_GSTIN.Checked = True Then
            Kind = "GSTIN" : ColCombo = Cbo_GSTINField
        ElseIf Rb_Aadhaar.Checked = True Then
            Kind = "Aadhaar" : ColCombo = Cbo_Aadhaar
        ElseIf RB_Others.Checked = True Then
            Kind = "Others" : ColCombo = Cbo_OtherField
        Else
            MessageBox.Show("Please select the pattern to validate.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ErrorProvider1.Clear()
        If ColCombo.SelectedItem Is Nothing OrElse ColCombo.SelectedItem.ToString = "--Please Select Column Name--" Then
            ErrorProvider1.SetError(ColCombo, "Please select the column name.")
            MessageBox.Show("Please select the column name.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Lst_SelInputFld.CheckedItems.Count = 0 Then
            MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The allowed 4th characters of a PAN (5th of the TAN, 6th of the GSTIN's PAN part).
        Dim Types As New List(Of String)
        If Kind = "PAN" Or Kind = "GSTIN" Then
            Dim Boxes As CheckBox() = If(Kind = "PAN", New CheckBox() {Chk_C, Chk_P, Chk_H, Chk_F, Chk_A, Chk_T, Chk_B, Chk_L, Chk_J, Chk_G},
                                                        New CheckBox() {Chk_C1, Chk_P1, Chk_H1, Chk_F1, Chk_A1, Chk_T1, Chk_B1, Chk_L1, Chk_J1, Chk_G1})
            For Each Box As CheckBox In Boxes
                If Kind = "GSTIN" Or Rb_Select_Assess_Type.Checked = False Or Box.Checked = True Then Types.Add(Box.Text)
            Next
            If Types.Count = 0 Then
                MessageBox.Show("Please select at least one assessee type.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If
        Dim Regx As String = Nothing
        Select Case Kind
            Case "PAN"
                Regx = "^[A-Z]{3}[" & String.Join("", Types) & "][A-Z][0-9]{4}[A-Z]$"
            Case "TAN"
                ' A TAN is four letters, five digits and a letter: the city code, then the letter the
                ' Deductor choice names, which follows it.
                Regx = "^" & If(RB2_Specified.Checked And Txt_TanCityState.Text.Trim <> "", Regex.Escape(Txt_TanCityState.Text.Trim.ToUpper), "[A-Z]{3}") &
                    If(RBtn2_Specified.Checked And Txt_TanDeductor.Text.Trim <> "", Regex.Escape(Txt_TanDeductor.Text.Trim.ToUpper), "[A-Z]") & "[0-9]{5}[A-Z]$"
            Case "GSTIN"
                Dim State As String = "[0-9]{2}"
                If Rb_Select_StateCode.Checked = True AndAlso Cbo_StateCode.SelectedItem IsNot Nothing Then State = Cbo_StateCode.SelectedItem.ToString.Split("-"c).Last.Trim
                Regx = "^" & State & "[A-Z]{3}[" & String.Join("", Types) & "][A-Z][0-9]{4}[A-Z][1-9A-Z]Z[0-9A-Z]$"
            Case "Aadhaar"
                Regx = "^[2-9][0-9]{11}$"
            Case "Others"
                If Txt_FinalFormat.Text.Trim = "" Then
                    MessageBox.Show("Please add the pattern to validate.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Regx = "^" & OthersFormatToRegex(Txt_FinalFormat.Text.Trim) & "$"
        End Select

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim Done As Boolean = False
        Try
            STartProgressBar()
            Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim RowCount As Integer = Sht.UsedRange.Rows.Count
            Dim PatCol As Integer = gCFOrderFields.IndexOf(ColCombo.SelectedItem.ToString) + 1
            Dim ShowCols As New List(Of Integer)
            Dim ShowNames As New List(Of String)
            For Each Fld As Object In Lst_SelInputFld.CheckedItems
                ShowCols.Add(gCFOrderFields.IndexOf(Fld.ToString) + 1)
                ShowNames.Add(Fld.ToString)
            Next
            Dim Results As New List(Of Object())
            For r As Integer = 2 To RowCount
                Dim Val As String = CStr(Sht.Cells(r, PatCol).Value & "").Trim
                If Kind = "Aadhaar" Then Val = Val.Replace(" ", "")
                Dim Status As String = If(Kind = "GSTIN", GSTINStatus(Val, Regx), If(Regex.IsMatch(Val, Regx), "Valid", "Invalid"))
                If Rb_ShowValidPatternOnly.Checked And Status <> "Valid" Then Continue For
                If Rb_ShowInvalidPatternOnly.Checked And Status = "Valid" Then Continue For
                Dim Line As New List(Of Object)
                For Each c As Integer In ShowCols
                    Line.Add(Sht.Cells(r, c).Value)
                Next
                Line.Add(Status)
                Results.Add(Line.ToArray)
            Next

            GFName = "Verify Pattern"
            ALgReActualFuncName = "Validate Patterns"
            ALgReFirstFld = ColCombo.SelectedItem.ToString
            ALgReSecFld = Kind
            Try
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                ActivityLogWrkShtName = CStr(Sht.Name)
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try
            TCAAT_AddTo_Table(1)

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Validate_" & Kind)
            Catch ex As Exception
            End Try
            Dim Out As Object = Globals.ThisAddIn.Application.ActiveSheet
            For c As Integer = 0 To ShowNames.Count - 1
                Out.Cells(1, c + 1).Value = ShowNames(c)
            Next
            Out.Cells(1, ShowNames.Count + 1).Value = "Status"
            If Results.Count = 0 Then
                Out.Cells(2, 1).Value = "No Records Found"
            End If
            For r As Integer = 0 To Results.Count - 1
                For c As Integer = 0 To Results(r).Length - 1
                    Out.Cells(r + 2, c + 1).Value = Results(r)(c)
                Next
            Next
            Out.Cells(1, 1).EntireRow.Font.Bold = True
            Out.Columns.AutoFit()
            Try
                Out.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Out.Range("A1").Select()
            Catch ex As Exception
            End Try
            Done = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        If Done Then Me.Close()
    End Sub

    ''' <summary>
    ''' The Others format as a regular expression: C a letter, N a digit, S any other character,
    ''' a bracketed list any one of its characters, and any other character itself.
    ''' </summary>
    Private Function OthersFormatToRegex(Format As String) As String
        Dim Rx As New System.Text.StringBuilder
        Dim i As Integer = 0
        While i < Format.Length
            Dim ch As Char = Format(i)
            If ch = "["c AndAlso Format.IndexOf("]"c, i) > i Then
                Dim Close As Integer = Format.IndexOf("]"c, i)
                Rx.Append("[" & Regex.Escape(Format.Substring(i + 1, Close - i - 1).Replace(",", "")) & "]")
                i = Close + 1
                Continue While
            End If
            Select Case ch
                Case "C"c : Rx.Append("[A-Za-z]")
                Case "N"c : Rx.Append("[0-9]")
                Case "S"c : Rx.Append("[^A-Za-z0-9]")
                Case Else : Rx.Append(Regex.Escape(ch.ToString))
            End Select
            i += 1
        End While
        Return Rx.ToString
    End Function

    ''' <summary>
    ''' "Valid" when the GSTIN fits the pattern and its 15th character is the check character of
    ''' the first fourteen (each character's value 0-35, weighted 1 and 2 in turn, the digits of
    ''' each product in base 36 summed); "Invalid Check Digit" when only the check fails.
    ''' </summary>
    Friend Shared Function GSTINStatus(Value As String, Pattern As String) As String
        If Not Regex.IsMatch(Value, Pattern) Then Return "Invalid"
        Const Chars As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim Sum As Integer = 0
        For i As Integer = 0 To 13
            Dim p As Integer = Chars.IndexOf(Value(i)) * If(i Mod 2 = 0, 1, 2)
            Sum += p \ 36 + p Mod 36
        Next
        If Chars((36 - Sum Mod 36) Mod 36) <> Value(14) Then Return "Invalid Check Digit"
        Return "Valid"
    End Function
End Class
