' Fills the eleven field combo boxes of the filter form with the names held in the shared gCFNum,
' gCFMoney, gCFDate and gCFStr collections, each name tagged with a type letter, and sets how the
' field, value and filter combos accept input. Two variants exist. FillCbFld_IdentifyFormat lists
' numeric, money and string names and then two fixed entries. FillCbFld_ByMask also lists date
' names and one fixed entry, and hides the eleven date pickers. Both append to whatever the combos
' already hold, so only one of them should run against empty lists, and only once.
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gives all eleven field combos the same list: numeric names tagged " (N)", then money names "
    ''' (C)", then string names " (S)", then "Format Character (S)" and "Field Length (N)". Because
    ''' the order is fixed, an index maps to a kind. With 3 numeric, 2 money and 4 string names,
    ''' indexes 0 to 2 are numeric, 3 to 4 are money, 5 to 8 are string, 9 is Format Character and
    ''' 10 is Field Length. Items.Add only appends, so a second call duplicates every entry.
    ''' </summary>
    Private Sub FillCbFld_IdentifyFormat()
        Dim CntNum As Integer
        Dim I As Integer
        Dim CntMny As Integer
        Dim CntString As Integer

        'combo field '
        CntNum = gCFNum.Count - 1
        ' The loop reads indexes 0 to Count - 1. When a collection is empty the upper bound is -1,
        ' so the body is skipped and that group is simply absent from the lists.
        For I = 0 To CntNum
            CboField1.Items.Add(gCFNum.Item(I) & " (N)")
            CboField2.Items.Add(gCFNum.Item(I) & " (N)")
            CboField3.Items.Add(gCFNum.Item(I) & " (N)")
            CboField4.Items.Add(gCFNum.Item(I) & " (N)")
            CboField5.Items.Add(gCFNum.Item(I) & " (N)")
            CboField6.Items.Add(gCFNum.Item(I) & " (N)")
            CboField7.Items.Add(gCFNum.Item(I) & " (N)")
            CboField8.Items.Add(gCFNum.Item(I) & " (N)")
            CboField9.Items.Add(gCFNum.Item(I) & " (N)")
            CboField10.Items.Add(gCFNum.Item(I) & " (N)")
            CboField11.Items.Add(gCFNum.Item(I) & " (N)")
        Next

        ' Money names follow all numeric names, so their indexes start at gCFNum.Count.
        CntMny = gCFMoney.Count - 1
        ' The " (C)" suffix is the only thing that separates a money field from a numeric one in
        ' the displayed text. The bare name is lost if the suffix is not stripped.
        For I = 0 To CntMny
            CboField1.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField2.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField3.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField4.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField5.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField6.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField7.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField8.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField9.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField10.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField11.Items.Add(gCFMoney.Item(I) & " (C)")
        Next

        ' String names come after the numeric and money groups. Their first index is gCFNum.Count
        ' + gCFMoney.Count.
        CntString = gCFStr.Count - 1
        For I = 0 To CntString
            CboField1.Items.Add(gCFStr.Item(I) & " (S)")
            CboField2.Items.Add(gCFStr.Item(I) & " (S)")
            CboField3.Items.Add(gCFStr.Item(I) & " (S)")
            CboField4.Items.Add(gCFStr.Item(I) & " (S)")
            CboField5.Items.Add(gCFStr.Item(I) & " (S)")
            CboField6.Items.Add(gCFStr.Item(I) & " (S)")
            CboField7.Items.Add(gCFStr.Item(I) & " (S)")
            CboField8.Items.Add(gCFStr.Item(I) & " (S)")
            CboField9.Items.Add(gCFStr.Item(I) & " (S)")
            CboField10.Items.Add(gCFStr.Item(I) & " (S)")
            CboField11.Items.Add(gCFStr.Item(I) & " (S)")
        Next

        ' These two fixed entries always take the last two positions. Their indexes are the total
        ' count of the three collections and one more than that, so they shift whenever any
        ' collection grows.
        CboField1.Items.Add("Format Character (S)")
        CboField1.Items.Add("Field Length (N)")
        CboField2.Items.Add("Format Character (S)")
        CboField2.Items.Add("Field Length (N)")
        CboField3.Items.Add("Format Character (S)")
        CboField3.Items.Add("Field Length (N)")
        CboField4.Items.Add("Format Character (S)")
        CboField4.Items.Add("Field Length (N)")
        CboField5.Items.Add("Format Character (S)")
        CboField5.Items.Add("Field Length (N)")
        CboField6.Items.Add("Format Character (S)")
        CboField6.Items.Add("Field Length (N)")
        CboField7.Items.Add("Format Character (S)")
        CboField7.Items.Add("Field Length (N)")
        CboField8.Items.Add("Format Character (S)")
        CboField8.Items.Add("Field Length (N)")
        CboField9.Items.Add("Format Character (S)")
        CboField9.Items.Add("Field Length (N)")
        CboField10.Items.Add("Format Character (S)")
        CboField10.Items.Add("Field Length (N)")
        CboField11.Items.Add("Format Character (S)")
        CboField11.Items.Add("Field Length (N)")


        ' DropDownList lets the user only pick an existing entry, so a field combo's text always
        ' matches one of the tagged names added above.
        CboField1.DropDownStyle = ComboBoxStyle.DropDownList
        CboField2.DropDownStyle = ComboBoxStyle.DropDownList
        CboField3.DropDownStyle = ComboBoxStyle.DropDownList
        CboField4.DropDownStyle = ComboBoxStyle.DropDownList
        CboField5.DropDownStyle = ComboBoxStyle.DropDownList
        CboField6.DropDownStyle = ComboBoxStyle.DropDownList
        CboField7.DropDownStyle = ComboBoxStyle.DropDownList
        CboField8.DropDownStyle = ComboBoxStyle.DropDownList
        CboField9.DropDownStyle = ComboBoxStyle.DropDownList
        CboField10.DropDownStyle = ComboBoxStyle.DropDownList
        CboField11.DropDownStyle = ComboBoxStyle.DropDownList

        'combo value'
        CboValue1.DropDownStyle = ComboBoxStyle.DropDown
        ' DropDown style leaves the value combos editable, so the user can type a value that is
        ' not in the list.
        CboValue2.DropDownStyle = ComboBoxStyle.DropDown
        CboValue3.DropDownStyle = ComboBoxStyle.DropDown
        CboValue4.DropDownStyle = ComboBoxStyle.DropDown
        CboValue5.DropDownStyle = ComboBoxStyle.DropDown
        CboValue6.DropDownStyle = ComboBoxStyle.DropDown
        CboValue7.DropDownStyle = ComboBoxStyle.DropDown
        CboValue8.DropDownStyle = ComboBoxStyle.DropDown
        CboValue9.DropDownStyle = ComboBoxStyle.DropDown
        CboValue10.DropDownStyle = ComboBoxStyle.DropDown
        CboValue11.DropDownStyle = ComboBoxStyle.DropDown

        'filter'
        CboFilter1.DropDownStyle = ComboBoxStyle.DropDownList
        ' The filter combos are restricted to picking from their items. No items are added to them
        ' here, so they must be filled elsewhere before they can offer a choice.
        CboFilter2.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter3.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter4.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter5.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter6.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter7.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter8.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter9.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter10.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter11.DropDownStyle = ComboBoxStyle.DropDownList

    End Sub
    ''' <summary>
    ''' Builds the same eleven field lists in a different order: numeric " (N)", money " (C)", date
    ''' " (D)", string " (S)", then a single "OutOfMask (S)" entry. With 2 numeric, 1 money, 2 date
    ''' and 3 string names, indexes run 0 to 1 numeric, 2 money, 3 to 4 date, 5 to 7 string, and 8
    ''' OutOfMask. Index-based logic written for the other variant does not apply, because the date
    ''' group and the fixed entries differ. Like the other method, it only appends.
    ''' </summary>
    Private Sub FillCbFld_ByMask()
        Dim CntNum As Integer
        Dim I As Integer
        Dim CntMny As Integer
        Dim CntDt As Integer
        Dim CntString As Integer

        'combo field '
        CntNum = gCFNum.Count - 1
        ' An empty collection leaves the loop body unrun, just as in the other variant.
        For I = 0 To CntNum
            CboField1.Items.Add(gCFNum.Item(I) & " (N)")
            CboField2.Items.Add(gCFNum.Item(I) & " (N)")
            CboField3.Items.Add(gCFNum.Item(I) & " (N)")
            CboField4.Items.Add(gCFNum.Item(I) & " (N)")
            CboField5.Items.Add(gCFNum.Item(I) & " (N)")
            CboField6.Items.Add(gCFNum.Item(I) & " (N)")
            CboField7.Items.Add(gCFNum.Item(I) & " (N)")
            CboField8.Items.Add(gCFNum.Item(I) & " (N)")
            CboField9.Items.Add(gCFNum.Item(I) & " (N)")
            CboField10.Items.Add(gCFNum.Item(I) & " (N)")
            CboField11.Items.Add(gCFNum.Item(I) & " (N)")
        Next

        ' Money indexes start at gCFNum.Count in this variant too.
        CntMny = gCFMoney.Count - 1
        For I = 0 To CntMny
            CboField1.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField2.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField3.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField4.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField5.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField6.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField7.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField8.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField9.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField10.Items.Add(gCFMoney.Item(I) & " (C)")
            CboField11.Items.Add(gCFMoney.Item(I) & " (C)")
        Next

        ' The date group exists only in this variant and sits between money and string. It pushes
        ' every string index up by gCFDate.Count compared with FillCbFld_IdentifyFormat.
        CntDt = gCFDate.Count - 1
        For I = 0 To CntDt
            CboField1.Items.Add(gCFDate.Item(I) & " (D)")
            CboField2.Items.Add(gCFDate.Item(I) & " (D)")
            CboField3.Items.Add(gCFDate.Item(I) & " (D)")
            CboField4.Items.Add(gCFDate.Item(I) & " (D)")
            CboField5.Items.Add(gCFDate.Item(I) & " (D)")
            CboField6.Items.Add(gCFDate.Item(I) & " (D)")
            CboField7.Items.Add(gCFDate.Item(I) & " (D)")
            CboField8.Items.Add(gCFDate.Item(I) & " (D)")
            CboField9.Items.Add(gCFDate.Item(I) & " (D)")
            CboField10.Items.Add(gCFDate.Item(I) & " (D)")
            CboField11.Items.Add(gCFDate.Item(I) & " (D)")
        Next

        ' String names start at gCFNum.Count + gCFMoney.Count + gCFDate.Count.
        CntString = gCFStr.Count - 1
        For I = 0 To CntString
            CboField1.Items.Add(gCFStr.Item(I) & " (S)")
            CboField2.Items.Add(gCFStr.Item(I) & " (S)")
            CboField3.Items.Add(gCFStr.Item(I) & " (S)")
            CboField4.Items.Add(gCFStr.Item(I) & " (S)")
            CboField5.Items.Add(gCFStr.Item(I) & " (S)")
            CboField6.Items.Add(gCFStr.Item(I) & " (S)")
            CboField7.Items.Add(gCFStr.Item(I) & " (S)")
            CboField8.Items.Add(gCFStr.Item(I) & " (S)")
            CboField9.Items.Add(gCFStr.Item(I) & " (S)")
            CboField10.Items.Add(gCFStr.Item(I) & " (S)")
            CboField11.Items.Add(gCFStr.Item(I) & " (S)")
        Next

        ' This is the single fixed last entry, at the index equal to the sum of all four
        ' collection counts.
        CboField1.Items.Add("OutOfMask (S)")
        CboField2.Items.Add("OutOfMask (S)")
        CboField3.Items.Add("OutOfMask (S)")
        CboField4.Items.Add("OutOfMask (S)")
        CboField5.Items.Add("OutOfMask (S)")
        CboField6.Items.Add("OutOfMask (S)")
        CboField7.Items.Add("OutOfMask (S)")
        CboField8.Items.Add("OutOfMask (S)")
        CboField9.Items.Add("OutOfMask (S)")
        CboField10.Items.Add("OutOfMask (S)")
        CboField11.Items.Add("OutOfMask (S)")

        ' Field combos accept only listed entries, which keeps each selection tied to one of the
        ' tagged names.
        CboField1.DropDownStyle = ComboBoxStyle.DropDownList
        CboField2.DropDownStyle = ComboBoxStyle.DropDownList
        CboField3.DropDownStyle = ComboBoxStyle.DropDownList
        CboField4.DropDownStyle = ComboBoxStyle.DropDownList
        CboField5.DropDownStyle = ComboBoxStyle.DropDownList
        CboField6.DropDownStyle = ComboBoxStyle.DropDownList
        CboField7.DropDownStyle = ComboBoxStyle.DropDownList
        CboField8.DropDownStyle = ComboBoxStyle.DropDownList
        CboField9.DropDownStyle = ComboBoxStyle.DropDownList
        CboField10.DropDownStyle = ComboBoxStyle.DropDownList
        CboField11.DropDownStyle = ComboBoxStyle.DropDownList

        ' Value combos stay editable for free-typed values.
        CboValue1.DropDownStyle = ComboBoxStyle.DropDown
        CboValue2.DropDownStyle = ComboBoxStyle.DropDown
        CboValue3.DropDownStyle = ComboBoxStyle.DropDown
        CboValue4.DropDownStyle = ComboBoxStyle.DropDown
        CboValue5.DropDownStyle = ComboBoxStyle.DropDown
        CboValue6.DropDownStyle = ComboBoxStyle.DropDown
        CboValue7.DropDownStyle = ComboBoxStyle.DropDown
        CboValue8.DropDownStyle = ComboBoxStyle.DropDown
        CboValue9.DropDownStyle = ComboBoxStyle.DropDown
        CboValue10.DropDownStyle = ComboBoxStyle.DropDown
        CboValue11.DropDownStyle = ComboBoxStyle.DropDown

        ' All eleven date pickers start hidden, even though date fields can be chosen. Any code
        ' that wants a picker shown has to set Visible again itself.
        DTPicker1.Visible = False
        DTPicker2.Visible = False
        DTPicker3.Visible = False
        DTPicker4.Visible = False
        DTPicker5.Visible = False
        DTPicker6.Visible = False
        DTPicker7.Visible = False
        DTPicker8.Visible = False
        DTPicker9.Visible = False
        DTPicker10.Visible = False
        DTPicker11.Visible = False


        ' As in the other variant, only the style of the filter combos is set, and their items are
        ' left untouched.
        CboFilter1.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter2.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter3.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter4.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter5.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter6.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter7.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter8.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter9.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter10.DropDownStyle = ComboBoxStyle.DropDownList
        CboFilter11.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

End Class
