' Checks each worksheet picked in the two master lists for blank cells in columns whose header
' font is red. For every sheet, ValidateMandatoryData activates it and calls
' ValidateInputDataMandatoryField, which runs ValidateMandatoryField and reads its outcome from
' the shared exitsub flag. ValidateMandatoryField copies the active sheet, fills the blanks in
' red-headed columns yellow and filters the copy to them, or deletes the copy when there are no
' such blanks. Each sheet's result goes into ListOfValidOrNot in checked order, with True meaning
' no blanks were found.
Imports Microsoft.Office.Interop.Excel


Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MstersMandate is True while ValidateMandatoryData runs the check, so the report sheet it
    ''' makes stays active; addedcnt counts the report sheets kept since the last reset.
    ''' </summary>
    Dim MstersMandate As Boolean = False
    Dim addedcnt As Integer = 0
    ''' <summary>
    ''' Only reset to False here, at the end of ValidateMandatoryData.
    ''' </summary>
    Dim TypeAll As Boolean = False

    Protected Sub ValidateMandatoryData()

        Dim ListOfCheckedMasters As New List(Of String)

        ' Each list is read in its own Try, so a failure in one still lets the other's checked
        ' names be gathered; names from chkl_Masters come first.
        Try

            For ik = 0 To chkl_Masters.CheckedItems.Count - 1
                ListOfCheckedMasters.Add(chkl_Masters.CheckedItems(ik).ToString())
            Next

        Catch ex As Exception

        End Try

        Try

            For ik = 0 To chkl_ModulesMasters.CheckedItems.Count - 1
                ListOfCheckedMasters.Add(chkl_ModulesMasters.CheckedItems(ik).ToString())
            Next

        Catch ex As Exception

        End Try

        For i = 0 To ListOfCheckedMasters.Count - 1

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' The name must match a worksheet in the active workbook; this call sits outside the
            ' Try, so the Catch below does not handle a missing sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ListOfCheckedMasters(i).ToString()).Activate()

            Try

                MstersMandate = True
                ' A True result means blanks were found, so it is stored inverted: the sheet
                ' counts as valid only when the check returns False.
                If ValidateInputDataMandatoryField() = False Then
                    ListOfValidOrNot.Add(True)
                Else
                    ListOfValidOrNot.Add(False)
                End If
                MstersMandate = False

            Catch ex As Exception

                ' On any error the sheet counts as invalid, Excel's alerts and screen updating are
                ' restored, the form closes and the remaining sheets are skipped, so
                ' ListOfValidOrNot may hold fewer entries than there are checked names.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

                MstersMandate = False
                ListOfValidOrNot.Add(False)

                Me.Close()
                Exit For

            End Try

        Next

        addedcnt = 0
        TypeAll = False

    End Sub

    Protected Sub ValidateMandatoryField()

        Dim shtnm As String = ""
        Dim listCols As New List(Of Integer)
        Dim mdcnt As Integer = 0

        ' exitsub is this method's result, read by ValidateInputDataMandatoryField; it ends True
        ' when blanks were marked or when any step fails, and False only when the copy is deleted.
        exitsub = False

        Try

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim nxtwksnm As String = Nothing
            nxtwksnm = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Copy places the duplicate after the current sheet and makes it active, so
            ' ActiveSheet below refers to the copy.
            Globals.ThisAddIn.Application.Worksheets(nxtwksnm).Copy(After:=Globals.ThisAddIn.Application.ActiveSheet)
            Dim sheetnm As String = nxtwksnm & "_MMD"
            Dim newsheetnm As String = Nothing
            Try
                newsheetnm = ListOfSheetNames(sheetnm)
                Globals.ThisAddIn.Application.ActiveSheet.Name = newsheetnm
            Catch ex As Exception
                ' If naming from "<sheet>_MMD" fails, the name comes from ListOfSheetNames("MMD")
                ' instead.
                newsheetnm = ListOfSheetNames("MMD")
                Globals.ThisAddIn.Application.ActiveSheet.Name = newsheetnm
            End Try

            shtnm = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Excel colors are R + G*256 + B*65536, so 255 is red, and the 65535 used further down
            ' is yellow.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255

            Dim cols As Integer = 1
            cols = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            '''''''''''''''FOR CELL BACKCOLOR '''''''''''''
            Dim firstRowColour As List(Of Integer) = New List(Of Integer)
            Dim fonClr As String = Nothing

            ' Only header row 1 is read; a column counts as mandatory when its header font color
            ' is 255 (red).
            For j As Integer = 1 To cols

                fonClr = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Font.Color()

                If fonClr = 255 Then
                    firstRowColour.Add(j)
                End If

            Next

            For iq As Integer = 0 To firstRowColour.Count - 1

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns(firstRowColour(iq)).Select()
                    ' SpecialCells raises an error when the column has no blank cells, so the
                    ' Catch skips that column and it is neither counted nor added to listCols. For
                    ' example, red headers in columns 2 and 5 with blanks only in column 2 give
                    ' mdcnt 1 and listCols {2}.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = XlPattern.xlPatternSolid
                        .PatternColorIndex = XlPattern.xlPatternAutomatic
                        .Color = 65535
                        .TintAndShade = 0
                        .PatternTintAndShade = 0
                    End With
                    mdcnt = mdcnt + 1
                    listCols.Add(firstRowColour(iq))
                Catch ex As Exception

                End Try

            Next

            If Not mdcnt < 1 Then

                Globals.ThisAddIn.Application.Cells(1, listCols(0)).Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                EndPrb()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                exitsub = True
            Else
                ' No mandatory column had blanks, so the copy is removed and the sheet passes.
                Globals.ThisAddIn.Application.Worksheets(newsheetnm).Delete()
                exitsub = False
                EndPrb()
            End If

            EndPrb()

        Catch ex As Exception

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            exitsub = True

        End Try

        Try

            ' listCols(0) throws when no column was marked, so the filter below is applied only to
            ' a copy that kept blanks.
            Dim filterField As String = CStr(listCols(0))

            Globals.ThisAddIn.Application.Sheets(If(CObj(shtnm), "")).Select()
            Dim addr As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            Dim arr() As String = addr.Split(":")
            addr = arr(1).ToString()
            addr = REMOVEALPHA(addr)
            Dim rws As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' RGB(255, 255, 0) equals 65535, the fill used above, so the filter shows only rows
            ' whose cell in the first marked column was blank.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & addr & "$" & rws).AutoFilter(Field:=filterField, Criteria1:=RGB(255, 255, 0), Operator:=XlAutoFilterOperator.xlFilterCellColor)

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs the mandatory-field check of ValidateMandatoryField on the active sheet and returns True
    ''' when some red-headed column has blank cells (the "_MMD" copy then shows them). Unless
    ''' MstersMandate is set, the checked sheet is made active again for the caller.
    ''' </summary>
    Protected Function ValidateInputDataMandatoryField() As Boolean
        Dim checkedSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        ValidateMandatoryField()
        ValidateInputDataMandatoryField = exitsub
        If exitsub = True Then addedcnt = addedcnt + 1
        If MstersMandate = False Then
            Try
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Restores the sheet that was checked, since ValidateMandatoryField may leave the
                ' copy or another sheet active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(checkedSheet).Activate()
            Catch ex As Exception
            End Try
        End If
    End Function

End Class
