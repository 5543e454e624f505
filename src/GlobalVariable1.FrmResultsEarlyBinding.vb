' Picks the query text and result title for the function named in GFName, fills the shared dataset
' cDs from that query or reuses a prepared table, and then adjusts the loaded rows. State is
' shared through fields: QryString, ResultFormName and Result_Form are set here, and cDs holds the
' rows afterwards. If ValidateQry is False once the fill is done, the progress bar is ended and
' the function returns the Boolean default, False. Otherwise it returns True.
Imports System.Data.SqlClient
Imports Mixpanel
Imports Newtonsoft.Json
Imports iTextSharp.text.pdf
Imports System.Data

Partial Public Class GlobalVariable1

    Public Shared Function FrmResultsEarlyBinding() As Boolean
        ' Most cases take the query from gREQryStr, and a few build it with a helper. Some cases
        ' set ResultFormName and others set Result_Form. A name that matches no case leaves
        ' QryString as it was.
        Select Case GFName
            Case "E2TallySoft", "RcptCashBankTrans", "MasterInfo_LM_Duplicates", "Consolidate Report"
                QryString = gREQryStr
            Case "Verify Pattern"
                QryString = VerifyPattern()
                ResultFormName = " Verify Pattern"
            Case "Validate GSTIN"
                QryString = ValidateGSTIN()
                ResultFormName = "Validate GSTIN"
            Case "DBTrans_Summary", "CashBankTrans_Summary", "CashTrans_Summary", "BankTrans_Summary", "XML2ExcelSummary"
                QryString = gREQryStr
            Case "LedgerVoucher_Classify"
                QryString = gREQryStr
                ResultFormName = "LedgerVoucher_Classify"
            Case "InventoryTrans_Group"
                QryString = gREQryStr
                ResultFormName = "InventoryTrans_Group"
            Case "AppendFiles_Condition"
                QryString = gREQryStr
                ResultFormName = "Append Files"
            Case "IdentifyDuplicates_QuickSummarise"
                QryString = gREQryStr
                ResultFormName = "Identify Duplicates"
            Case "SampleFunction"
                QryString = gREQryStr
                ResultFormName = "Sample Function"
            Case "CC_Extract", "LedVch_Extract", "DayBook_Extract", "LedgerVoucher"
                QryString = gREQryStr
            Case "GSTRMatching"
                QryString = gREQryStr
                Result_Form = "GSTR Matching"
            Case "CashBank_Duplicates"
                QryString = gREQryStr
                Result_Form = "Cash/Bank Transactions"
            Case "DB_Summary"
                QryString = DB_Summary()
                ResultFormName = "DB Summary"
            Case "GSTR2Matching"
                QryString = GSTR2()
                ResultFormName = "GSTR-2 Matching"

        End Select

        ' For these function names, and for the SumOfDays and WeekOfYear increment values, no
        ' query runs, so cDs keeps whatever it held before this call.
        If GFName <> "CumulativeTotal" And GFName <> "SystematicSampling" And GFName <> "RSF" And GFName <> "NumGaps" And GFName <> "DateGaps" And GFName <> "CharGaps" And GFName <> "Sequence" And GFName <> "DateDifference" And GFName <> "DaysNDates" Then
            If gReIncrVal = "SumOfDays" Then
            ElseIf gReIncrVal = "WeekOfYear" Then
            Else

                If GFName = "InventoryTrans_Group" Then
                    Try
                        ' The Clear sits inside a Try with an empty Catch, so a failure such as
                        ' cDs being Nothing is ignored before the refill.
                        cDs.Clear()

                    Catch ex As Exception
                    End Try
                    cDs = FillDataset(QryString, CommandType.Text, Nothing)
                ElseIf GFName = "TopLastRecord" Then
                    ' A DataTable can belong to only one DataSet. If TopLast_Datatable is already
                    ' attached elsewhere, Add throws, and the Catch adds a copy of the table
                    ' instead.
                    If TopLast_Datatable.Rows.Count > 0 Then
                        Try
                            cDs = New DataSet()
                            cDs.Tables.Add(TopLast_Datatable)
                        Catch ex As Exception
                            cDs = New DataSet()
                            cDs.Tables.Add(TopLast_Datatable.Copy)
                        End Try
                    Else

                        cDs = FillDataset(QryString, CommandType.Text, Nothing)
                    End If
                Else

                    cDs = FillDataset(QryString, CommandType.Text, Nothing)
                End If

                If ValidateQry = False Then
                    EndProgressBar()
                    Exit Function
                End If
            End If
        End If

        Try
            ' If cDs has no tables, the exception is caught and the progress bar is ended, the
            ' same as when the first table has no rows.
            If Not cDs.Tables(0).Rows.Count < 1 Then
                If GFName = "SNumeric" Or GFName = "SDate" Or GFName = "SCharacter" Then
                    With cDs.Tables(0)
                        ' Appends a StrataNo column and numbers the rows in order from 1. For
                        ' example, three rows get 1, 2 and 3, written into the last column, which
                        ' is the new one.
                        .Columns.Add("StrataNo", System.Type.GetType("System.Double"))
                        For i As Integer = 0 To .Rows.Count - 1
                            .Rows(i)(.Columns.Count - 1) = i + 1
                        Next i
                        '=====ADD STRATA NO in the Result DATASET
                    End With
                End If
            Else
                EndProgressBar()
            End If
        Catch : EndProgressBar() : End Try

        Try
            ' When ExcelReplacedStatus is "Yes", the digit run 1020304050 is removed from the text
            ' of every cell in every table, and the cell is written back as a string.
            If ExcelReplacedStatus = "Yes" Then
                Dim dt As New DataTable
                dt = cDs.Tables(0)
                For d As Integer = 0 To cDs.Tables.Count - 1
                    dt = cDs.Tables(d)
                    For i As Integer = 0 To dt.Rows.Count - 1
                        For j As Integer = 0 To dt.Columns.Count - 1
                            Try
                                ' Row and column bounds come from table d, and a cell
                                ' that cannot be read or written is
                                ' skipped by the empty Catch.
                                cDs.Tables(d).Rows(i).Item(j) = cDs.Tables(d).Rows(i).Item(j).ToString.Replace("1020304050", "")

                            Catch ex As Exception

                            End Try

                        Next
                    Next
                Next

            End If
        Catch ex As Exception

        End Try

        ' This line is reached even when the first table is empty or missing, because those cases
        ' only end the progress bar.
        FrmResultsEarlyBinding = True
    End Function

End Class
