' Fills one of eleven filter combo boxes, CboFilter1 through CboFilter11, with the values of one
' of four arrays, and handles cancelling the dialog. FillFilterComboBox picks the box by the
' number idx and the array by a type tag: "(N)" reads pNumList, "(C)" pCurList, "(D)" pDateList
' and "(S)" pStrList. The arrays are only read here, so they must already hold their values when
' the method is called. A box can be refilled at any time because each call clears it first. The
' Cancel button clears the shared gSoAPAnalyticalFilter, closes the form and forces a garbage
' collection.
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A valid idx with a tag other than the four listed empties that box and adds nothing, because
    ''' the Clear runs before the Select Case and no Case Else exists. Each branch copies the whole
    ''' chosen array from index 0 to GetUpperBound(0), in order, so the box lists items in array
    ''' order. An empty array has an upper bound of -1, so its loop runs zero times and the box
    ''' stays empty.
    ''' </summary>
    Public Sub FillFilterComboBox(type As String, idx As Integer)
        If idx = 1 Then
            ' Clearing first makes the call replace the list. Without it, choosing a new type for
            ' the same box would append the new values after the old ones.
            CboFilter1.Items.Clear()

            Select Case type
                Case "(N)"
                    ' Example: if pNumList has 4 elements, GetUpperBound(0) is 3, and the loop
                    ' adds elements 0, 1, 2 and 3, leaving the box with 4 items.
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        ' Each element is added as the object stored in the array, and the combo
                        ' box displays it by its ToString text.
                        CboFilter1.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter1.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    ' Date values are added as stored and no formatting is applied here, so the
                    ' text shown is whatever each pDateList element converts to.
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter1.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter1.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 2 Then
            ' The branch for idx 2 repeats branch 1 exactly but targets CboFilter2. Any change to
            ' the tag set or to how values are added must be made in all eleven branches to keep
            ' the boxes consistent.
            CboFilter2.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter2.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter2.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    ' The tag decides the source array only. The same array can be loaded into
                    ' several boxes, and each box gets its own copy of the item list.
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter2.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter2.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 3 Then
            CboFilter3.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter3.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter3.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter3.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter3.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 4 Then
            ' Only the box named by idx is cleared and refilled. The other ten keep whatever items
            ' they already held.
            CboFilter4.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter4.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter4.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter4.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter4.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 5 Then
            CboFilter5.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter5.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter5.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter5.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter5.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 6 Then
            CboFilter6.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter6.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter6.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter6.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter6.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 7 Then
            ' As in every branch, the tag comparison must match one of the four strings exactly,
            ' including the parentheses, for anything to be added.
            CboFilter7.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter7.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter7.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter7.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter7.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 8 Then
            CboFilter8.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter8.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter8.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter8.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter8.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 9 Then
            CboFilter9.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter9.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter9.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter9.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter9.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 10 Then
            ' Boxes 10 and 11 follow the same pattern as the others.
            CboFilter10.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter10.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter10.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter10.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter10.Items.Add(pStrList(i))
                    Next
            End Select
        ElseIf idx = 11 Then
            ' idx 11 is the last value handled. An idx of 12 or more, or 0 or less, matches no
            ' ElseIf, so the Sub ends without clearing or filling any box.
            CboFilter11.Items.Clear()

            Select Case type
                Case "(N)"
                    For i As Integer = 0 To pNumList.GetUpperBound(0)
                        CboFilter11.Items.Add(pNumList(i))
                    Next

                Case "(C)"
                    For i As Integer = 0 To pCurList.GetUpperBound(0)
                        CboFilter11.Items.Add(pCurList(i))
                    Next

                Case "(D)"
                    For i As Integer = 0 To pDateList.GetUpperBound(0)
                        CboFilter11.Items.Add(pDateList(i))
                    Next

                Case "(S)"
                    For i As Integer = 0 To pStrList.GetUpperBound(0)
                        CboFilter11.Items.Add(pStrList(i))
                    Next
            End Select
        End If
    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        ' Setting the shared gSoAPAnalyticalFilter to Nothing before closing means any code that
        ' reads it after this dialog closes finds no filter object from this session.
        gSoAPAnalyticalFilter = Nothing
        Me.Close()
        ' GC.Collect runs after Close, so objects released by the form and the cleared reference
        ' can be collected. It only reclaims objects that no longer have any remaining references.
        GC.Collect()
    End Sub
End Class
