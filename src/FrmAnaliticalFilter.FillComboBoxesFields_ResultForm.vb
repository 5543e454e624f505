' Builds the list of selectable result columns for eleven matching rows of field, value and filter
' controls, then sets how those controls accept input. Field names come from comma-separated
' strings in GlobalVariable1 (SecondaryFld, FirstFld, GroupFld), with a column count in
' ClassifyDiff; these must be set before this runs. Every CboField box gets the same entries in
' the same order: SumOf entries, then ClassifyOn_/CountOf pairs, then group name/Cnt_ pairs, then
' numbered Compute_Result entries. Each entry ends in an " (S)" or " (N)" tag. Items are only
' appended and never cleared, so a second call lists every entry twice.
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    Private Sub FillComboBoxesFields_ResultForm()

        ' ArrayCol2 holds the SecondaryFld names, ArrayCol1 the FirstFld names and ArrayCol3 the
        ' GroupFld names; the combo boxes are filled from these lists.
        Dim ArrayCol2 As New ArrayList
        Dim ArrayCol1 As New ArrayList
        Dim ArrayCol3 As New ArrayList
        ' Each split has its own Try, so a failing source string, such as Nothing making Split
        ' throw, leaves only that list empty. Split does not trim, so "A, B" yields "A" and " B",
        ' and an empty string yields one empty name.
        Try
            Dim Fields2() As String = GlobalVariable1.SecondaryFld.Split(","c)
            For iField2 As Integer = 0 To Fields2.Length - 1
                ArrayCol2.Add(Fields2(iField2))
            Next
        Catch ex As Exception
        End Try

        Try
            Dim Fields1() As String = GlobalVariable1.FirstFld.Split(","c)
            For iField1 As Integer = 0 To Fields1.Length - 1
                ArrayCol1.Add(Fields1(iField1))
            Next
        Catch ex As Exception
        End Try

        Try
            Dim Fields3() As String = GlobalVariable1.GroupFld.Split(","c)
            For iField3 As Integer = 0 To Fields3.Length - 1
                ArrayCol3.Add(Fields3(iField3))
            Next
        Catch ex As Exception
        End Try

        ' For an empty list the bound is -1, so the loop body never runs and no SumOf entries are
        ' added.
        Dim nCntFld2 As Integer
        nCntFld2 = ArrayCol2.Count - 1
        For iTemp1 As Integer = 0 To nCntFld2
            ' For example, SecondaryFld "Qty,Amt" adds "SumOfQty (N)" then "SumOfAmt (N)" to each
            ' of the eleven field boxes.
            Me.CboField1.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField2.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField3.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField4.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField5.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField6.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField7.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField8.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField9.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField10.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
            Me.CboField11.Items.Add("SumOf" & ArrayCol2(iTemp1) & " (N)")
        Next

        Dim nCntFld1 As Integer
        nCntFld1 = ArrayCol1.Count - 1
        ' Each FirstFld name adds two adjacent entries, the " (S)" ClassifyOn_ entry then the "
        ' (N)" CountOf entry. With "Region,Dept" a box lists ClassifyOn_Region, CountOfRegion,
        ' ClassifyOn_Dept, CountOfDept.
        For iTemp2 As Integer = 0 To nCntFld1
            Me.CboField1.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField1.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField2.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField2.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField3.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField3.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField4.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField4.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField5.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField5.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField6.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField6.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField7.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField7.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField8.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField8.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField9.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField9.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField10.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField10.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
            Me.CboField11.Items.Add("ClassifyOn_" & ArrayCol1(iTemp2) & " (S)")
            Me.CboField11.Items.Add("CountOf" & ArrayCol1(iTemp2) & " (N)")
        Next

        Dim nCntFld3 As Integer
        nCntFld3 = ArrayCol3.Count - 1
        For iTemp3 As Integer = 0 To nCntFld3
            ' Group names are listed unprefixed with " (S)", each followed by its "Cnt_" count
            ' entry tagged " (N)".
            Me.CboField1.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField1.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField2.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField2.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField3.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField3.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField4.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField4.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField5.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField5.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField6.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField6.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField7.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField7.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField8.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField8.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField9.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField9.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField10.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField10.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
            Me.CboField11.Items.Add(ArrayCol3(iTemp3) & " (S)")
            Me.CboField11.Items.Add("Cnt_" & ArrayCol3(iTemp3) & " (N)")
        Next

        ' For a String, VB's = Nothing is also true for an empty string, so both Nothing and ""
        ' skip the computed entries.
        If GlobalVariable1.ClassifyDiff = Nothing Then
        Else
            ' Integer.Parse throws on text that is not a whole number. No Try surrounds it, so the
            ' exception leaves this method after the field boxes already hold their other entries,
            ' and the style settings below are not applied.
            Dim NoOfComputeCol As Integer = Integer.Parse(GlobalVariable1.ClassifyDiff)
            Dim TempTillComputeCol As Integer = NoOfComputeCol
            ' The count is 1-based: ClassifyDiff "3" adds Compute_Result1 through Compute_Result3.
            ' Zero or a negative value runs no iterations.
            For incTemp As Integer = 1 To TempTillComputeCol
                Me.CboField1.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField2.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField3.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField4.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField5.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField6.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField7.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField8.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField9.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField10.Items.Add("Compute_Result" & incTemp & " (N)")
                Me.CboField11.Items.Add("Compute_Result" & incTemp & " (N)")
            Next
        End If

        ' DropDownList lets the user pick only from the entries added above and not type a field
        ' name.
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

        ' The value boxes use DropDown, so the user can type a value as well as pick from their
        ' lists.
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

        ' All eleven date pickers start hidden.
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

        ' The filter boxes are also list-only, but this method adds no items to them.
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
End Class
