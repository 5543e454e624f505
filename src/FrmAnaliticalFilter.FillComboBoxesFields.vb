' Fills eleven field-selection combo boxes with field names from four typed lists, tagging each
' name with a type suffix, and sets the starting style or visibility of the matching value, filter
' and date-picker controls. When a field is picked in a row, one shared handler reads the suffix
' back from the item text and the row number from the control's name, then passes both to
' FillFilterComboBox. A shared date-picker handler copies the picker's text into the value box of
' the same row. Rows are tied together only by the number at the end of CboFieldN, CboValueN,
' CboFilterN and DTPickerN, so those names must stay matched.
Imports System.Drawing.Imaging
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.EventArgs
Imports Microsoft.Office.Tools.Ribbon
Imports WinCER_Grid
Imports System.Windows.Forms
Imports System.Net.WebRequestMethods
Imports Mixpanel
Imports Newtonsoft.Json
Imports File = System.IO.File


Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Items are appended and the boxes are never cleared here, so a second call lists every field
    ''' twice. Groups go in the order numeric, currency, date, string, each in its list order.
    ''' Example: gCFNum = {Qty, Price}, ExtractFlds holds only Qty and GFName = "ExtractFields", so
    ''' every box gets "Qty (N)" and no entry for Price.
    ''' </summary>
    Private Sub FillComboBoxesFields()
        For i As Integer = 0 To gCFNum.Count - 1
            ' GFName is tested on each pass; any value other than "ExtractFields" adds every field
            ' in the list without checking ExtractFlds.
            If GFName = "ExtractFields" Then
                If ExtractFlds.Contains(gCFNum(i)) Then
                    ' The " (N)" suffix is what CboField1_SelectedIndexChanged searches for to
                    ' choose the numeric filter set, so changing it here means changing that
                    ' handler too.
                    Me.CboField1.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField2.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField3.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField4.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField5.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField6.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField7.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField8.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField9.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField10.Items.Add(gCFNum(i) & " (N)")
                    Me.CboField11.Items.Add(gCFNum(i) & " (N)")
                End If

            Else
                ' Without the ExtractFields mode, every numeric field goes into all eleven boxes.
                Me.CboField1.Items.Add(gCFNum(i) & " (N)")
                Me.CboField2.Items.Add(gCFNum(i) & " (N)")
                Me.CboField3.Items.Add(gCFNum(i) & " (N)")
                Me.CboField4.Items.Add(gCFNum(i) & " (N)")
                Me.CboField5.Items.Add(gCFNum(i) & " (N)")
                Me.CboField6.Items.Add(gCFNum(i) & " (N)")
                Me.CboField7.Items.Add(gCFNum(i) & " (N)")
                Me.CboField8.Items.Add(gCFNum(i) & " (N)")
                Me.CboField9.Items.Add(gCFNum(i) & " (N)")
                Me.CboField10.Items.Add(gCFNum(i) & " (N)")
                Me.CboField11.Items.Add(gCFNum(i) & " (N)")
            End If


        Next
        ' Currency fields, same filtering as the numeric loop, tagged " (C)".
        For i As Integer = 0 To gCFMoney.Count - 1
            If GFName = "ExtractFields" Then
                If ExtractFlds.Contains(gCFMoney(i)) Then
                    Me.CboField1.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField2.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField3.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField4.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField5.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField6.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField7.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField8.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField9.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField10.Items.Add(gCFMoney(i) & " (C)")
                    Me.CboField11.Items.Add(gCFMoney(i) & " (C)")
                End If
            Else
                Me.CboField1.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField2.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField3.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField4.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField5.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField6.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField7.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField8.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField9.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField10.Items.Add(gCFMoney(i) & " (C)")
                Me.CboField11.Items.Add(gCFMoney(i) & " (C)")
            End If
        Next


        ' Date fields, tagged " (D)"; this suffix makes the selection handler request the date
        ' filter set.
        For i As Integer = 0 To gCFDate.Count - 1
            If GFName = "ExtractFields" Then
                If ExtractFlds.Contains(gCFDate(i)) Then
                    Me.CboField1.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField2.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField3.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField4.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField5.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField6.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField7.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField8.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField9.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField10.Items.Add(gCFDate(i) & " (D)")
                    Me.CboField11.Items.Add(gCFDate(i) & " (D)")
                End If


            Else
                Me.CboField1.Items.Add(gCFDate(i) & " (D)")
                Me.CboField2.Items.Add(gCFDate(i) & " (D)")
                Me.CboField3.Items.Add(gCFDate(i) & " (D)")
                Me.CboField4.Items.Add(gCFDate(i) & " (D)")
                Me.CboField5.Items.Add(gCFDate(i) & " (D)")
                Me.CboField6.Items.Add(gCFDate(i) & " (D)")
                Me.CboField7.Items.Add(gCFDate(i) & " (D)")
                Me.CboField8.Items.Add(gCFDate(i) & " (D)")
                Me.CboField9.Items.Add(gCFDate(i) & " (D)")
                Me.CboField10.Items.Add(gCFDate(i) & " (D)")
                Me.CboField11.Items.Add(gCFDate(i) & " (D)")
            End If
        Next

        ' String fields, tagged " (S)", added last so they appear at the end of each list.
        For i As Integer = 0 To gCFStr.Count - 1
            If GFName = "ExtractFields" Then
                If ExtractFlds.Contains(gCFStr(i)) Then
                    Me.CboField1.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField2.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField3.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField4.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField5.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField6.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField7.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField8.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField9.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField10.Items.Add(gCFStr(i) & " (S)")
                    Me.CboField11.Items.Add(gCFStr(i) & " (S)")
                End If


            Else
                Me.CboField1.Items.Add(gCFStr(i) & " (S)")
                Me.CboField2.Items.Add(gCFStr(i) & " (S)")
                Me.CboField3.Items.Add(gCFStr(i) & " (S)")
                Me.CboField4.Items.Add(gCFStr(i) & " (S)")
                Me.CboField5.Items.Add(gCFStr(i) & " (S)")
                Me.CboField6.Items.Add(gCFStr(i) & " (S)")
                Me.CboField7.Items.Add(gCFStr(i) & " (S)")
                Me.CboField8.Items.Add(gCFStr(i) & " (S)")
                Me.CboField9.Items.Add(gCFStr(i) & " (S)")
                Me.CboField10.Items.Add(gCFStr(i) & " (S)")
                Me.CboField11.Items.Add(gCFStr(i) & " (S)")
            End If

        Next
        ' DropDownList stops typing, so the field text is always one of the tagged items added
        ' above and always carries a suffix the selection handler recognises.
        Me.CboField1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField2.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField3.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField4.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField5.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField6.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField7.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField8.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField9.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField10.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboField11.DropDownStyle = ComboBoxStyle.DropDownList

        ' Value boxes stay editable (DropDown) so a value can be typed freely or written in by the
        ' date-picker handler through Text.
        Me.CboValue1.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue2.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue3.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue4.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue5.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue6.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue7.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue8.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue9.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue10.DropDownStyle = ComboBoxStyle.DropDown
        Me.CboValue11.DropDownStyle = ComboBoxStyle.DropDown


        ' All eleven date pickers start hidden in every row.
        Me.DTPicker1.Visible = False
        Me.DTPicker2.Visible = False
        Me.DTPicker3.Visible = False
        Me.DTPicker4.Visible = False
        Me.DTPicker5.Visible = False
        Me.DTPicker6.Visible = False
        Me.DTPicker7.Visible = False
        Me.DTPicker8.Visible = False
        Me.DTPicker9.Visible = False
        Me.DTPicker10.Visible = False
        Me.DTPicker11.Visible = False
        ' Filter boxes are list-only, so only entries placed by FillFilterComboBox can be chosen.
        Me.CboFilter1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter2.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter3.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter4.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter5.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter6.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter7.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter8.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter9.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter10.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFilter11.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub
    ''' <summary>
    ''' One handler serves all eleven pickers; the row is worked out from the sender's name instead
    ''' of from which event fired.
    ''' </summary>
    Private Sub DTPicker1_ValueChanged(sender As Object, e As EventArgs) Handles DTPicker1.ValueChanged, DTPicker2.ValueChanged, DTPicker3.ValueChanged, DTPicker4.ValueChanged, DTPicker5.ValueChanged, DTPicker6.ValueChanged, DTPicker7.ValueChanged, DTPicker8.ValueChanged, DTPicker9.ValueChanged, DTPicker10.ValueChanged, DTPicker11.ValueChanged
        Dim TempDTPicker, TempValue As Control
        ' sender is typed Object, so .name is resolved by late binding at run time.
        Dim SenderText As String = sender.name 'get the Actual Name of the Date Picker

        ' Stripping the prefix leaves only the row number, e.g. "DTPicker7" becomes "7", which
        ' then picks out CboValue7.
        SenderText = SenderText.Replace("DTPicker", "")
        ' The picker is looked up again by name, giving the same control that raised the event.
        TempDTPicker = FindControl(Me, "DTPicker" & SenderText)
        TempValue = FindControl(Me, "CboValue" & SenderText)
        ' Text is the picker's displayed, formatted date, so the value box gets the date as shown,
        ' not a DateTime value.
        TempValue.Text = TempDTPicker.Text  'Get the Value From The Date Picker and Insert it Into the Related Value Combo Box
    End Sub
    ''' <summary>
    ''' Shared by all eleven field boxes; the row number and field type are both read from strings,
    ''' not from the event source.
    ''' </summary>
    Private Sub CboField1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboField1.SelectedIndexChanged, CboField2.SelectedIndexChanged, CboField3.SelectedIndexChanged, CboField4.SelectedIndexChanged, CboField5.SelectedIndexChanged, CboField6.SelectedIndexChanged, CboField7.SelectedIndexChanged, CboField8.SelectedIndexChanged, CboField9.SelectedIndexChanged, CboField10.SelectedIndexChanged, CboField11.SelectedIndexChanged

        Dim SenderText As String = sender.name 'Get the Actual Name of the Field Combo Box
        Dim ActualText As String = sender.text 'Get the Actual Text of the Selected Field
        Dim Boundary As Integer
        ' The leftover digits are turned into an Integer by implicit conversion, e.g. "CboField10"
        ' gives 10, which is passed to FillFilterComboBox as the row.
        Boundary = SenderText.Replace("CboField", "")  'Replace CboField Text to Get The Index Only 1-2-3-4-...-
        ' Contains searches the whole item text, and the checks run in the order N, C, D, S, so
        ' the first suffix found decides the type. When the text has none of them, for example
        ' when it is empty, no filter list is filled.
        If ActualText.Contains("(N)") Then 'If Selected Field is Numeric
            FillFilterComboBox("(N)", Boundary)
        ElseIf ActualText.Contains("(C)") Then 'If Selected Field is Currency
            FillFilterComboBox("(C)", Boundary)
        ElseIf ActualText.Contains("(D)") Then 'If Selected Field is Date
            FillFilterComboBox("(D)", Boundary)
        ElseIf ActualText.Contains("(S)") Then 'If Selected Field is String
            FillFilterComboBox("(S)", Boundary)
        End If
    End Sub

End Class
