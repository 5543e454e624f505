' Fills the eleven field-picker combo boxes of the filter rows with labels built from the
' comma-separated field lists held in GlobalVariable1, then sets the style of each row's field,
' value and filter combos and hides its date picker. Row n of the form is made of CboFieldn,
' CboValuen, DTPickern and CboFiltern for n from 1 to 11, and every CboField receives the same
' labels in the same order. FillCbFld_Numeric and FillCbFld_Quick are alternative fillers that
' differ only in which labels they generate; their styling steps are identical. Neither clears the
' combos first, so running either twice, or both, leaves duplicate labels in every list.
Partial Public Class FrmAnaliticalFilter
    Inherits Form

    ''' <summary>
    ''' Builds each CboField list from three fixed entries followed by the GroupFld parts. FirstFld
    ''' and SecondaryFld are used whole, not split: with FirstFld "Qty", SecondaryFld "Amt" and
    ''' GroupFld "Region,Type" each CboField gets Count_Qty (N), Sum_Amt (N), StrataNo (N), Region
    ''' (S), Cnt_Region (N), Type (S), Cnt_Type (N), seven items in all. A SecondaryFld of "A,B"
    ''' would give the single label Sum_A,B (N).
    ''' </summary>
    Private Sub FillCbFld_Numeric()
        Dim _Field As New ArrayList

        ' If GroupFld is Nothing, Split throws and the empty Catch swallows it, leaving _Field
        ' empty so each combo gets only the three fixed entries.
        Try
            ' This array holds the parts of GroupFld. Split does not trim, so "Region, Type"
            ' yields " Type" with a leading space, and that space is carried into the labels.
            Dim _SecondaryFldSplit() As String = GlobalVariable1.GroupFld.Split(",")
            For id As Integer = 0 To _SecondaryFldSplit.Length - 1
                _Field.Add(_SecondaryFldSplit(id))
            Next
        Catch ex As Exception
        End Try

        ' The fixed entries come first in every combo, so indexes 0 to 2 of each CboField hold
        ' these three labels whatever GroupFld contains. The " (N)" and " (S)" suffixes are part
        ' of the item text, so code that reads a selected item sees them.
        CboField1.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField1.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField1.Items.Add("StrataNo (N)")

        CboField2.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField2.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField2.Items.Add("StrataNo (N)")

        CboField3.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField3.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField3.Items.Add("StrataNo (N)")

        CboField4.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField4.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField4.Items.Add("StrataNo (N)")

        CboField5.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField5.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField5.Items.Add("StrataNo (N)")

        CboField6.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField6.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField6.Items.Add("StrataNo (N)")

        CboField7.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField7.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField7.Items.Add("StrataNo (N)")

        CboField8.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField8.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField8.Items.Add("StrataNo (N)")

        CboField9.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField9.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField9.Items.Add("StrataNo (N)")

        CboField10.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField10.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField10.Items.Add("StrataNo (N)")

        CboField11.Items.Add("Count_" & GlobalVariable1.FirstFld & " (N)")
        CboField11.Items.Add("Sum_" & GlobalVariable1.SecondaryFld & " (N)")
        CboField11.Items.Add("StrataNo (N)")

        ' Each group field adds two labels to every combo, the bare name tagged (S) and a Cnt_
        ' label tagged (N), so each CboField ends with 3 + 2 × (number of GroupFld parts) items.
        For id As Integer = 0 To _Field.Count - 1
            CboField1.Items.Add(_Field(id) & " (S)")
            CboField1.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField2.Items.Add(_Field(id) & " (S)")
            CboField2.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField3.Items.Add(_Field(id) & " (S)")
            CboField3.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField4.Items.Add(_Field(id) & " (S)")
            CboField4.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField5.Items.Add(_Field(id) & " (S)")
            CboField5.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField6.Items.Add(_Field(id) & " (S)")
            CboField6.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField7.Items.Add(_Field(id) & " (S)")
            CboField7.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField8.Items.Add(_Field(id) & " (S)")
            CboField8.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField9.Items.Add(_Field(id) & " (S)")
            CboField9.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField10.Items.Add(_Field(id) & " (S)")
            CboField10.Items.Add("Cnt_" & _Field(id) & " (N)")
            CboField11.Items.Add(_Field(id) & " (S)")
            CboField11.Items.Add("Cnt_" & _Field(id) & " (N)")
        Next

        ' DropDownList limits the field pickers to the listed entries, so the user cannot type a
        ' label that is not in the list.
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

        ' Value combos stay editable (DropDown), so a value can be typed as well as picked from
        ' any items they hold.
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

        ' Every row starts with its date picker hidden.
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

        ' Filter combos are restricted to their listed entries; this method adds no items to them,
        ' it only sets their style.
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

    ''' <summary>
    ''' Splits all three lists and appends Compute_Result entries. Order in each CboField: every
    ''' SecondaryFld part, then Count_/Total_ pairs for each FirstFld part, then name/Cnt_ pairs for
    ''' each GroupFld part, then Compute_Result1..n. Example: SecondaryFld "Amt", FirstFld "Qty",
    ''' GroupFld "Region" and ClassifyDiff "2" give Amt (N), Count_Qty (N), Total_Qty (N), Region
    ''' (S), Cnt_Region (N), Compute_Result1 (N), Compute_Result2 (N).
    ''' </summary>
    Private Sub FillCbFld_Quick()
        Dim _SecondaryFld As New ArrayList
        Dim _FirstFld As New ArrayList
        Dim _GroupFld As New ArrayList

        'Secondary
        Try
            ' Each list is split in its own Try, so a Nothing value empties only that list and the
            ' other two are still read.
            Dim _SecondaryFldSplit() As String = GlobalVariable1.SecondaryFld.Split(",")
            For id As Integer = 0 To _SecondaryFldSplit.Length - 1
                _SecondaryFld.Add(_SecondaryFldSplit(id))
            Next
        Catch ex As Exception
        End Try

        Try
            ' Same split as above; parts keep any spaces around the commas.
            Dim _FirstFldSplit() As String = GlobalVariable1.FirstFld.Split(",")
            For id As Integer = 0 To _FirstFldSplit.Length - 1
                _FirstFld.Add(_FirstFldSplit(id))
            Next
        Catch ex As Exception
        End Try

        Try
            ' GroupFld is split the same way as in FillCbFld_Numeric, so both methods produce
            ' identical name/Cnt_ pairs for it.
            Dim _GroupFldSplit() As String = GlobalVariable1.GroupFld.Split(",")
            For id As Integer = 0 To _GroupFldSplit.Length - 1
                _GroupFld.Add(_GroupFldSplit(id))
            Next
        Catch ex As Exception
        End Try

        ' One label per SecondaryFld part, tagged (N) with no prefix; FillCbFld_Numeric instead
        ' uses SecondaryFld only inside a single Sum_ label.
        For id As Integer = 0 To _SecondaryFld.Count - 1
            CboField1.Items.Add(_SecondaryFld(id) & " (N)")
            CboField2.Items.Add(_SecondaryFld(id) & " (N)")
            CboField3.Items.Add(_SecondaryFld(id) & " (N)")
            CboField4.Items.Add(_SecondaryFld(id) & " (N)")
            CboField5.Items.Add(_SecondaryFld(id) & " (N)")
            CboField6.Items.Add(_SecondaryFld(id) & " (N)")
            CboField7.Items.Add(_SecondaryFld(id) & " (N)")
            CboField8.Items.Add(_SecondaryFld(id) & " (N)")
            CboField9.Items.Add(_SecondaryFld(id) & " (N)")
            CboField10.Items.Add(_SecondaryFld(id) & " (N)")
            CboField11.Items.Add(_SecondaryFld(id) & " (N)")
        Next
        ' Each FirstFld part yields two labels, Count_ then Total_, so two FirstFld parts add four
        ' items to every combo.
        For id As Integer = 0 To _FirstFld.Count - 1
            CboField1.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField1.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField2.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField2.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField3.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField3.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField4.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField4.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField5.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField5.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField6.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField6.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField7.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField7.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField8.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField8.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField9.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField9.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField10.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField10.Items.Add("Total_" & _FirstFld(id) & " (N)")
            CboField11.Items.Add("Count_" & _FirstFld(id) & " (N)")
            CboField11.Items.Add("Total_" & _FirstFld(id) & " (N)")
        Next

        ' Name/Cnt_ pairs follow all FirstFld labels, so group entries always sit after the
        ' SecondaryFld and FirstFld ones.
        For id As Integer = 0 To _GroupFld.Count - 1
            CboField1.Items.Add(_GroupFld(id) & " (S)")
            CboField1.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField2.Items.Add(_GroupFld(id) & " (S)")
            CboField2.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField3.Items.Add(_GroupFld(id) & " (S)")
            CboField3.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField4.Items.Add(_GroupFld(id) & " (S)")
            CboField4.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField5.Items.Add(_GroupFld(id) & " (S)")
            CboField5.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField6.Items.Add(_GroupFld(id) & " (S)")
            CboField6.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField7.Items.Add(_GroupFld(id) & " (S)")
            CboField7.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField8.Items.Add(_GroupFld(id) & " (S)")
            CboField8.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField9.Items.Add(_GroupFld(id) & " (S)")
            CboField9.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField10.Items.Add(_GroupFld(id) & " (S)")
            CboField10.Items.Add("Cnt_" & _GroupFld(id) & " (N)")
            CboField11.Items.Add(_GroupFld(id) & " (S)")
            CboField11.Items.Add("Cnt_" & _GroupFld(id) & " (N)")

        Next

        ' When ClassifyDiff equals Nothing no Compute_Result entries are added; if it is a String,
        ' a comparison with = Nothing is also true for an empty string in VB.
        If GlobalVariable1.ClassifyDiff = Nothing Then

        Else
            ' Integer.Parse sits outside any Try, so a value that is not a whole number raises
            ' FormatException (or OverflowException beyond Int32 range), leaving the method after
            ' the field labels are added but before any of the styling below runs.
            Dim _Diff As Integer = Integer.Parse(GlobalVariable1.ClassifyDiff)
            ' Counting starts at 1, so "3" adds Compute_Result1, Compute_Result2 and
            ' Compute_Result3, while "0" or a negative number adds none.
            For id As Integer = 1 To _Diff
                CboField1.Items.Add("Compute_Result" & id & " (N)")
                CboField2.Items.Add("Compute_Result" & id & " (N)")
                CboField3.Items.Add("Compute_Result" & id & " (N)")
                CboField4.Items.Add("Compute_Result" & id & " (N)")
                CboField5.Items.Add("Compute_Result" & id & " (N)")
                CboField6.Items.Add("Compute_Result" & id & " (N)")
                CboField7.Items.Add("Compute_Result" & id & " (N)")
                CboField8.Items.Add("Compute_Result" & id & " (N)")
                CboField9.Items.Add("Compute_Result" & id & " (N)")
                CboField10.Items.Add("Compute_Result" & id & " (N)")
                CboField11.Items.Add("Compute_Result" & id & " (N)")
            Next

        End If

        ' Field pickers are fixed-list here as in FillCbFld_Numeric, so only the generated labels
        ' can be chosen.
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

        ' Value combos stay editable so a value can be typed freely.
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

        ' Date pickers start hidden on all eleven rows.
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

        ' Filter combos are set to fixed-list style only; no items are added to them here.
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
