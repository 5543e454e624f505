' Builds a per-ledger summary of the active worksheet and lays it out on a sheet, with small
' helpers that rewrite an XML file, turn a two-digit month into a short name and release a COM
' object. Extract_TransactionSummary puts a grouped SQL query over the active sheet into the
' shared field gREQryStr and the workbook path into s. It then calls FrmResultsEarlyBinding and
' checks cDs, and when rows exist it hands off to FrmNavigate to classify and export them. The
' sheet the export leaves active is renamed, its headers and amount columns are formatted, and a
' NetAmount column is added.
Imports System
Imports System.Net.Http
Imports System.Net.Mail
Imports System.Net.Http.Headers
Imports System.Threading
Imports System.IO
Imports System.Threading.Thread
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Xml
Imports Microsoft
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlHAlign
Imports Microsoft.Office.Interop.Excel.XlVAlign
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites test_Db.XML under pfFolderPath from XmlStr, dropping each line that contains an
    ''' opening or closing UDF tag. A failure to delete the old file is ignored, while a failure to
    ''' filter or write is shown in a message box.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If (File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")) = True Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' Because vbCrLf is listed first, a CRLF pair splits once instead of leaving an empty
            ' entry between CR and LF. StringSplitOptions.None keeps genuinely blank lines in the
            ' output.
            Dim newText() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            System.Threading.Thread.Sleep(3000)
            Try
                Dim list As List(Of String) = New List(Of String)(newText)
                ' Walking backwards lets RemoveAt shift only entries already checked: with five
                ' lines, removing index 3 moves index 4, which was visited first.
                For i As Integer = list.Count - 1 To 0 Step -1
                    ' A match anywhere in the line removes the whole line, including any other
                    ' content on it.
                    If (list(i).Contains("<UDF:") Or list(i).Contains("</UDF:")) Then
                        list.RemoveAt(i)
                    End If
                Next
                File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", list) ' Here you can write to file 
            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Maps "01" to "12" to a three-letter English month. Any other input comes back unchanged, so
    ''' "07" gives "Jul" but "7" gives "7".
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Releases one reference to the COM object and forces a collection either way; setting the
    ''' ByVal parameter to Nothing does not clear the caller's variable.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    Private Sub Extract_TransactionSummary()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            GlobalVariable1.STartProgressBar()
            Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            Dim QryStr As String = Nothing
            ' Groups the active sheet's rows by LedgerName, counting rows and rounding debit and
            ' credit totals to two decimals; a sheet named Book is read as [Book$].
            QryStr = "Select [LedgerName],Count(isnull([LedgerName])) as CountOfLedgerName,Round(Sum([Debit]),2) as [SumOfDebit],Round(Sum([Credit]),2) as [SumOfCredit] From [" & SheetName & "$] Group By [LedgerName] Order By [LedgerName] Asc"
            ' The query and then the workbook's full path are passed through shared fields rather
            ' than arguments.
            gREQryStr = QryStr
            Dim nSheetName As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FrmNav As New FrmNavigate
            With FrmNav
                If FrmResultsEarlyBinding() = True Then
                    ' An empty first table in cDs ends the run with a notice and no new sheet.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' If FrmResultsEarlyBinding returns False, the Else below stops before any
                    ' renaming or formatting.
                    nSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If
            End With
            ' An export that made no sheet leaves the source sheet active; it is left as it was.
            If nSheetName = SheetName Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Globals.ThisAddIn.Application.Sheets(nSheetName).Select()
                Try
                    ' Tries Transaction_Summary first; if that is rejected, the current second (0
                    ' to 59) is appended, such as Transaction_Summary42, and if that also fails
                    ' the sheet keeps its exported name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary"
                Catch ex As Exception
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary" & Now.Second
                    Catch ex1 As Exception

                    End Try
                End Try
                ' Records whichever name the sheet ended up with.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' In the query's column order, C and D hold the debit and credit totals, so they
                ' get the Comma style, and B1 is retitled Count.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' End(xlToRight) stops before the first blank cell, so only the contiguous header row
            ' from A1 is centred; errors in this block are ignored.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try
        Try
            ' ur counts used rows including the header, so data runs from row 2 to ur; with ur of
            ' 10 the formula fills E2:E10.
            Dim ur As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' C minus D on the same row, debit total minus credit total; 500 and 200 give 300.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' With ur of 2 there is one data row and E2 already holds its formula, so no fill is
            ' done.
            If ur > 2 Then Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & ur & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & ur & "").Select()
            ' Pasting the values over the same range replaces the formulas with their results, so
            ' NetAmount no longer depends on C and D, and CutCopyMode = 0 clears the copy marquee.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = 0
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try
    End Sub

End Class
