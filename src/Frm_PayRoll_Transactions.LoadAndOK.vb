' Runs a payroll-transactions form inside an Excel add-in. Loading shows the source options,
' proposes an April-to-March period and reads the installed Excel version. OK either runs the
' input-tab routine, hands over to the DayBook_Ledger dialog, or runs the extract routine and
' rebuilds the active sheet. The rebuild turns the sheet's row-1 headers into a grouped query,
' runs it through FrmNavigate, exports the result to a new sheet, deletes the source sheet, then
' renames and formats the result. Excel's ScreenUpdating and DisplayAlerts are off while work runs
' and are restored at the end of OK and by Cancel.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    Private Sub Frm_PayRoll_Transactions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Payroll - Transactions"
        ' The shared string flag starts at "False" and becomes "True" only while OK hands over to
        ' DayBook_Ledger.
        TCAAT_PayRoll_Trans_DBLogic = "False"
        EducationalMode()
        Close_LoadingBox = ""

        ' In educational mode only the Tally gateway option is offered; otherwise both options are
        ' shown, and the Custom option reveals GroupBox4.
        If EduMode = "Yes" Then
            Rb_TallyGateway.Visible = True
            Rb_Custom.Visible = False

        Else

            Rb_TallyGateway.Visible = True
            Rb_Custom.Visible = True
        End If

        Try
            Dim CurrentYear As Integer
            ' The period runs 1 April to 31 March, switching at July: in month 5 of year Y it is 1
            ' April Y-1 to 31 March Y, and in month 8 it is 1 April Y to 31 March Y+1.
            If Date.Today.Month < 7 Then
                CurrentYear = Date.Today.Year
            Else
                CurrentYear = Date.Today.Year + 1
            End If
            Dim StartDate As Date
            Dim EndDate As Date

            StartDate = New Date(CurrentYear - 1, 4, 1)
            EndDate = New Date(CurrentYear, 3, 31)
            Dtp_StartDate.Value = StartDate
            Dtp_EndDate.Value = EndDate

            Try
                ' Each lookup has its own Try so a failure in the first still lets the second run,
                ' and loading carries on with the range above.
                GettingActiveFinYearStart()
            Catch ex As Exception

            End Try

            Try
                GettingActiveFinYearEnd()
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try

        Try
            Dim objRegistryKey As RegistryKey
            ' Reads the default value of CurVer under HKEY_CLASSES_ROOT\Excel.Application into
            ' msoffice; if either key is missing, the exception is swallowed and msoffice keeps
            ' its previous value.
            Using objExcelKey As RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application")
                objRegistryKey = objExcelKey.OpenSubKey("CurVer")
                Using objRegistryKey
                    msoffice = objRegistryKey.GetValue("").ToString()
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub


    '---changing month number to month name-----
    Private Function getMonthName(ByVal Num As String) As String
        Try
            ' Matches only zero-padded two-digit strings, so "07" gives "Jul" while "7" falls
            ' through.
            If Num = "01" Then Return "Jan"
            If Num = "02" Then Return "Feb"
            If Num = "03" Then Return "Mar"
            If Num = "04" Then Return "Apr"
            If Num = "05" Then Return "May"
            If Num = "06" Then Return "Jun"
            If Num = "07" Then Return "Jul"
            If Num = "08" Then Return "Aug"
            If Num = "09" Then Return "Sep"
            If Num = "10" Then Return "Oct"
            If Num = "11" Then Return "Nov"
            If Num = "12" Then Return "Dec"
        Catch ex As Exception

        End Try
        ' Any input that is not "01" to "12" comes back unchanged.
        Return Num
    End Function
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' The old file is removed first, and a failed delete is ignored so the write below
                ' still runs.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf is listed before vbLf and vbCr so a Windows line break splits once instead of
            ' leaving an empty line between.
            Dim xmlArr() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As New List(Of String)(xmlArr)
            ' Walking backwards keeps the indices of lines not yet checked valid after RemoveAt; a
            ' line holding a UDF tag is dropped whole, along with anything else on it.
            For i As Integer = list.Count - 1 To 0 Step -1
                If list(i).Contains("<UDF:") = True Or list(i).Contains("</UDF:") = True Then
                    list.RemoveAt(i)
                End If
            Next i
            Dim lines As IEnumerable(Of String) = list
            File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", lines)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        If TabControl1.SelectedTab.Name = "Input" Then
            InputTab_Code()
        ElseIf TabControl1.SelectedTab.Name = "Extract" Then
            ' This path closes the form and opens DayBook_Ledger modally instead of running the
            ' extract.
            If Me.Rb_SelectedOptions.Checked = True Then

                TCAAT_PayRoll_Trans_DBLogic = "True"

                Me.Close()

                Dim ptt As New DayBook_Ledger
                ptt.ShowDialog()
                Exit Sub
            End If
            ExtractTab_Code()
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                STartProgressBar()


                Dim ActiveSheetName As String
                ActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Dim TempSt As String = ""
                Dim TempSt1 As String = ""

                Try
                    ' Builds two lists from the row-1 headers of the used range: First() select
                    ' terms and the matching Group By terms.
                    Dim LastColumn As Object = Globals.ThisAddIn.Application.ActiveSheet.usedrange.Columns.Count
                    For col As Object = 1 To LastColumn
                        Dim ColumnNames As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value
                        ' For a sheet Data with headers Emp and Pay this yields SELECT
                        ' First([Data$].[Emp]) as [Emp],First([Data$].[Pay]) as [Pay] FROM [Data$]
                        ' Group By [Data$].[Emp],[Data$].[Pay], grouping on every column so
                        ' identical rows collapse into one.
                        TempSt = TempSt & "First([" & ActiveSheetName & "$].[" & ColumnNames & "]) as [" & ColumnNames & "],"
                        TempSt1 = TempSt1 & "[" & ActiveSheetName & "$].[" & ColumnNames & "],"
                    Next col
                    TempSt = TempSt.TrimEnd(",")
                    TempSt1 = TempSt1.TrimEnd(",")

                Catch ex As Exception
                End Try
                GFName = "DayBook_Extract"
                Dim Str As String = "SELECT " & TempSt & " FROM [" & ActiveSheetName & "$] Group By " & TempSt1 & ""
                If Str Is Nothing Then
                    Str = ""
                End If
                gREQryStr = Str
                Dim Temp_Sheetname As String = ""
                ' The workbook path and gREQryStr are left in shared fields for the query run
                ' below.
                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim LNavigate As New FrmNavigate
                With LNavigate

                    If FrmResultsEarlyBinding() = True Then
                        ' Returning here closes the form and restores ScreenUpdating and
                        ' DisplayAlerts first, as the end of this handler does.
                        If cDs.Tables(0).Rows.Count = 0 Then
                            EndProgressBar()
                            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.Close()
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Exit Sub
                        End If

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False

                        LNavigate.LoadClassify()
                        LNavigate.ExportToExcel()
                        ' The sheet that is active after the export is taken as the result sheet;
                        ' if nothing was exported the name stays empty.
                        Temp_Sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End If


                End With


                Try
                    ' DisplayAlerts is off, so Excel deletes the source sheet without asking. It
                    ' goes only when a result sheet has replaced it.
                    If Temp_Sheetname <> "" Then Globals.ThisAddIn.Application.Sheets(ActiveSheetName).Delete
                    ' With an empty result name this Select throws, the catch skips the renaming
                    ' and formatting, and the source sheet is kept.
                    Globals.ThisAddIn.Application.Sheets(Temp_Sheetname).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Payroll_Transactions")
                    Globals.ThisAddIn.Application.Columns("E:F").Select
                    ' Columns E and F are given Excel's built-in Comma number style.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Range("A1").Select

                Catch ex As Exception

                End Try

                ' The filter and frozen header row are applied to whatever sheet is active at this
                ' point.
                Add_Filter()
                FreezeHeaderRow()

            Catch ex As Exception

            End Try


        End If

        ' Reached after every tab's work, so the progress bar ends, the flag resets to "False" and
        ' Excel's display settings come back on.
        EndProgressBar()
        Me.Close()
        TCAAT_PayRoll_Trans_DBLogic = "False"
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
    Private Function ConvertToLetter(ByVal num As Integer) As String
        ' Converts a 1-based column number to letters for 1 to 702 (A to ZZ): 28 becomes 27, 27 \
        ' 26 = 1 gives A and 27 Mod 26 = 1 gives B, so "AB"; 702 gives "ZZ".
        num -= 1
        ' Check lower limit. Numbers less 
        ' than 1 return -.
        If (num < 0) Or (num >= 702) Then
            Return "-"
        End If

        If num < 26 Then
            ' Single letter.
            Return CChar(Chr(Asc("A") + num))
        Else
            ' Double letter.
            Return CChar(Chr(num \ 26 + Asc("A") - 1)) &
                CChar(Chr(num Mod 26 + Asc("A")))
        End If
    End Function

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' Releases the COM reference; GC.Collect in Finally runs whether or not the release
            ' throws.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            ' Hides the custom settings group only when this option becomes checked, not when it
            ' is cleared.
            GroupBox4.Visible = False
        End If

    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GroupBox4.Visible = True
        End If
    End Sub


    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Cancel restores the Excel display settings that OK turns off.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


End Class
