Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    Public Sub removetranswithoutDebitCreditDate_Mulitple(ByVal StartRowNo As Integer)
        Try
            Dim RowStart As Integer = 0
            RowStart = StartRowNo

            Dim DatesColName As String = cb_SelectDate.SelectedItem.ToString()
            Dim DebitColNo As Integer = 0
            Dim CreditColNo As Integer = 0
            Dim DatesColNo As Integer = 0
            Dim RowCount As Integer = 0
            Dim RowCurrent As Integer = 0

            Try

            Catch ex As Exception

            End Try
            Try

            Catch ex As Exception

            End Try
            Try
                ' Exact match in the header row gives a 1-based column number. With no match, the
                ' error is swallowed and DatesColNo stays 0.
                DatesColNo = Globals.ThisAddIn.Application.WorksheetFunction.Match(DatesColName, Globals.ThisAddIn.Application.ActiveSheet.Rows(RowStart), 0)

            Catch ex As Exception

            End Try
            RowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            RowCount = RowCount + 2

            RowCurrent = 1
            RowCurrent = StartRowNo
            RowCurrent = RowCurrent + 1
            Try

                ' Walks from the bottom up so that deleting a row never shifts a row still to be
                ' visited. The header at StartRowNo is never visited. For example, StartRowNo 3
                ' and 100 used rows visit rows 102 down to 4.
                For RowCurrent = RowCount To RowCurrent Step -1

                    Dim DebitStr As String = ""
                    Dim CreditStr As String = ""
                    Dim DateStr As String = ""
                    DebitStr = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCurrent, DebitColNo).Value)
                    CreditStr = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCurrent, CreditColNo).Value)
                    DateStr = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCurrent, DatesColNo).Value)
                    If DateStr <> Nothing Or DateStr <> "" Then
                        Dim objDate As DateTime

                        Try

                            objDate = DateStr
                        Catch ex As Exception

                        End Try

                        ' A failed conversion leaves objDate at its default, which equals this
                        ' value, so a date that cannot be read deletes the row.
                        If objDate = "#12:00:00 AM#" Then
                            Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()
                        Else
                            ' Rows where both amounts are blank or "0" are deleted.
                            If ((DebitStr = "" Or DebitStr = Nothing Or DebitStr = "0") And (CreditStr = "" Or CreditStr = Nothing Or CreditStr = "0")) Then
                                Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()
                            Else


                                ' Only the debit is checked when it is present, and the credit
                                ' only when the debit is blank. A non-numeric amount deletes the
                                ' row.
                                If DebitStr <> "" Or DebitStr <> Nothing Then
                                    If IsNumeric(DebitStr) Then


                                    Else
                                        Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()
                                    End If
                                ElseIf CreditStr <> "" Or CreditStr <> Nothing Then
                                    If IsNumeric(CreditStr) Then


                                    Else
                                        Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()

                                    End If
                                End If

                            End If
                        End If
                    Else
                        ' A blank date deletes the row.
                        Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()
                    End If
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub

    Protected Sub convertData_Multiple(ByVal startRowNum As Integer, ByVal StartcolNum As Integer)

        Try


            pintMultiple += 1
            ' Each call moves the bar one step. A value above Maximum throws, and the outer catch
            ' then skips the whole copy.
            ProgressBar1.Value = pintMultiple
            UpdatePBar()
            Dim ColumnCount As Integer = 0
            ColumnCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count



            Dim totalDateCol As Integer = 0
            Dim totalDateRow As Integer = 0
            Dim DateRow As Integer = 0
            Dim totalRowCount As Integer = 0


            totalDateCol = StartcolNum
            totalDateRow = startRowNum
            DateRow = totalDateRow
            Dim totalFieldCount As Integer = ColumnCount
            totalRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Dim objArray As New List(Of String)
            totalDateRow += 1

            For r As Integer = 2 To totalRowCount
                objArray.Clear()
                For i As Integer = 1 To ColumnCount


                    Dim objstr As String = Nothing
                    Dim getvalue As String = ""
                    Try
                        getvalue = Globals.ThisAddIn.Application.ActiveSheet.Cells(r, i).Value

                    Catch ex As Exception

                    End Try
                    Try


                        ' A cell matching a column name marks a header row, which is dropped.
                        If datatab.Columns.Contains(getvalue) Then
                            objArray.Clear()
                            Exit For

                        End If
                    Catch ex As Exception

                    End Try

                    Try

                        objArray.Add(getvalue)
                    Catch ex As Exception

                    End Try
                Next

                Try
                    If objArray.Count <> 0 Then
                        ' All-blank rows are skipped.
                        If (objArray.All(Function(x) String.IsNullOrWhiteSpace(x))) Then

                        Else
                            ' Values map to columns by position. More values than columns throws,
                            ' and only this row is skipped.
                            datatab.Rows.Add(objArray.ToArray())

                        End If
                    End If

                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

    End Sub

End Class
