' Formats the active Excel sheet after a report has been written to it. Amount column pairs get
' Comma style and right alignment. In "Column-Wise" display mode, column N gets a due-date formula
' that is cleared under a blank-credit-period filter, and M and N get headers. Columns whose
' header matches an unchecked option are then deleted, the header row is styled, the progress bar
' ends and a temporary XML file is removed. Each stage has its own Try with an empty Catch, so a
' failure skips only that stage. Every step acts on ActiveSheet and Selection, so each Select must
' come before the Selection call it sets up.
Imports Microsoft.Office.Interop
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code15()

        '================ Format Column for Dr And Cr Amt
        Try
            ' The column pairs E:F, K:L, O:P and S:T each get the built-in Comma style, and the
            ' three later pairs are right-aligned in the next block.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select() '07
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select() '08
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select() '08
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select() '08
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select() '08
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select() '08
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select() '08
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        Catch ex As Exception
        End Try

        'Mapping Due Date
        Try
            ' AutoFilter with no arguments toggles the filter on the region around A1, switching
            ' it off if it is on and on if it is off.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception
        End Try
        Try
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                Dim Lastcolum As Integer

                Lastcolum = 0
                ' The used range's row count serves as the last row, which is correct only when
                ' the used range starts at row 1. For example, one header and 200 data rows give
                ' 201, so the fill spans N2:N201.
                Lastcolum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' In R1C1 notation seen from column N, RC[-13] is column A and RC[-1] is column M.
                ' Each row therefore gets A + M + 1. With a date in A and 30 in M, N is that date
                ' plus 31 days.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=+RC[-13]+RC[-1]+1"
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' AutoFill copies the relative formula down, so each row refers to its own A and M
                ' cells.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("N2:N" & Lastcolum & ""))
                Globals.ThisAddIn.Application.Range("N2:N" & Lastcolum & "").Select()
                'Autofilter
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Field 13 of A:N is column M, and the criterion "=" keeps only rows where M is
                ' blank.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$N$" & Lastcolum & "").AutoFilter(Field:=13, Criteria1:="=")
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' End(xlDown) stops at the last filled cell before a gap, so the selection to
                ' clear runs from N2 down to that point only.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.Columns("N:N").Select
                ' A date format makes the A + M + 1 serial numbers display as dates.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Range("A1").Select()

                ' This second toggle removes the filter that was applied above.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            End If
        Catch ex As Exception
        End Try

        Try
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                ' The headers are written only in Column-Wise mode, the same condition under which
                ' N was filled.
                Globals.ThisAddIn.Application.Range("M1").Value = "CreditPeriod"
                Globals.ThisAddIn.Application.Range("N1").Value = "DueDate"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("M:N").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            End If
        Catch ex As Exception
        End Try

        Try
            ' Column N gets the date format in every mode, not only in Column-Wise.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Columns("N:N").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception
        End Try


        'Delete Column based Extra Column
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            ' Screen repainting and alert prompts are turned off while the columns are deleted.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The loop runs from column 50 down to column 1 because each deletion shifts the
            ' columns to its right one place left. Going right to left keeps unvisited columns
            ' from moving into the index being checked. Only the first 50 columns are inspected.
            For i As Integer = 50 To 1 Step -1
                ' Each unchecked option deletes the columns whose row-1 header matches its names
                ' exactly, while a checked option keeps them.
                If M_Chk_CC_Parent.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).Value = "CC_Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).Value = "CC_Parent1" Then
                        Globals.ThisAddIn.Application.ActiveSheet.columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).Value = "CC_Parent2" Then
                        Globals.ThisAddIn.Application.ActiveSheet.columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).Value = "CC_Parent3" Then
                        Globals.ThisAddIn.Application.ActiveSheet.columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If

                If M_Chk_PartyName1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).Value = "PartyLedgerName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If
                If M_Chk_Narration1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If
                If M_Chk_Ext_PriGrp.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If
                If M_Chk_Ext_Parent.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.columns(i).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        ' This header styling sits outside any Try, so an error here leaves the method before the
        ' progress bar ends and before the file cleanup.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow().VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

        ' The progress bar is ended before the temporary file is removed.
        GlobalVariable1.EndProgressBar()
        Try
            ' The temporary test_Db.XML file under pfFolderPath\PRISAREX\T_CAAT is deleted if it
            ' exists, and any error from the delete is ignored.
            If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
