' Drives the Excel side of the columnar sales register form: the OK handler validates the output
' options, records the checked ledgers, runs the register build, then copies the resulting sheet
' once for each chosen output and runs the matching transaction routine on each copy. The sheet
' named by SheetFileName is then deleted, and Excel's alert and screen-updating settings, switched
' off for the run, are restored whether the form closes through OK or Cancel. Helpers strip UDF
' lines from an XML string into a fixed file, turn two-digit month numbers into short names and
' remove empty columns from the active sheet.
Option Explicit On
Imports Microsoft.Office.Interop
Imports System.Data
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports System.Linq
Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Releases a COM reference and forces a garbage collection so Excel interop objects are freed;
    ''' any error from the release is ignored.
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
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' Any earlier copy is removed first; a failed delete is ignored, and WriteAllLines
                ' below overwrites an existing file anyway.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then

                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' Splitting on all three line-ending forms copes with mixed input; for example "<A>",
            ' "<UDF:X>1</UDF:X>", "</A>" on three lines keeps only the first and third.
            Dim strArray As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            ' Initialize a List using the strArray
            Dim lines As New List(Of String)(strArray)
            ' Walking backwards keeps indexes valid while RemoveAt shifts later items down. A line
            ' holding an opening or closing UDF tag is dropped whole, including any content on it.
            For l = lines.Count - 1 To 0 Step -1
                If lines(l).Contains("<UDF:") Or lines(l).Contains("</UDF:") Then
                    lines.RemoveAt(l)
                End If
            Next

            ' UPDATE THE FILE FROM THE NEW LIST OF LINES
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", lines)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps "01" to "12" to three-letter English month names; anything else, such as "1" or "13",
    ''' comes back unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then : Return ("Jan")
            ElseIf Num = "02" Then : Return ("Feb")
            ElseIf Num = "03" Then : Return ("Mar")
            ElseIf Num = "04" Then : Return ("Apr")
            ElseIf Num = "05" Then : Return ("May")
            ElseIf Num = "06" Then : Return ("Jun")
            ElseIf Num = "07" Then : Return ("Jul")
            ElseIf Num = "08" Then : Return ("Aug")
            ElseIf Num = "09" Then : Return ("Sep")
            ElseIf Num = "10" Then : Return ("Oct")
            ElseIf Num = "11" Then : Return ("Nov")
            ElseIf Num = "12" Then : Return ("Dec")
            End If
        Catch ex As Exception
        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Deletes each column within the used-range count that has no non-blank cells, working from
    ''' the right so a deletion never shifts a column still to be checked; with 5 columns and column
    ''' 3 empty, columns 5 and 4 are checked before 3 is removed.
    ''' </summary>
    Private Sub TL_DeleteColumn()
        Try
            Dim i As Long
            For i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same loop as TL_DeleteColumn, with the same result.
    ''' </summary>
    Private Sub Del_EmpCol()
        Try
            Dim i As Long
            For i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' At least one output option must be ticked; otherwise the handler stops before
            ' changing any Excel setting.
            If Chk_Columnar4SelLedgers.Checked = False And Chk_Columnar4NotSelectedLedgers.Checked = False Then
                MessageBox.Show("Please select atleast one option from Display Results In.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        ' Alerts stay off so the sheet deletion below runs without a confirmation prompt; both
        ' flags are restored at the end of the handler.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Clearing first stops ledgers from an earlier click from piling up; the list stays
            ' empty unless the ledger option is chosen.
            Ary_ListOfSelectedLedgerNames.Clear()
            If Rb_Ledger.Checked = True Then
                For i = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                    Ary_ListOfSelectedLedgerNames.Add(Chk_SelectLedger.CheckedItems(i).ToString())
                Next i
            End If
        Catch ex As Exception
        End Try
        Try
            SalesRegistersColumnar()
        Catch ex As Exception
        End Try
        ' The sheet active after the build is the source for both copies below.
        Dim SheetNow As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim SheetNow1 As String
        Dim sh1 As String
        Try
            If Chk_Columnar4NotSelectedLedgers.Checked = True Then
                Globals.ThisAddIn.Application.Sheets(SheetNow).Select()
                SheetNow1 = Globals.ThisAddIn.Application.ActiveSheet.Name

                Globals.ThisAddIn.Application.Sheets(SheetNow1).Select()
                ' Copying with After leaves the new copy active, so the rename and the transaction
                ' routine act on the copy, not the source.
                Globals.ThisAddIn.Application.Sheets(SheetNow1).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                sh1 = "SalesRegCol_CorrLedgers"
                Try
                    ' The base name is passed through ListOfSheetNames; if naming fails, the copy
                    ' keeps Excel's default name.
                    CreatedShtName = ListOfSheetNames(sh1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = CreatedShtName
                Catch ex As Exception
                End Try
                Transactions_Columnar4NotSelLedgers()
            End If
        Catch ex As Exception
        End Try
        Try
            If Chk_Columnar4SelLedgers.Checked = True Then
                ' Reselecting the source makes this second copy come from the built sheet rather
                ' than from the copy just made.
                Globals.ThisAddIn.Application.Sheets(SheetNow).Select()
                Dim SheetBack1 As String = Globals.ThisAddIn.Application.ActiveSheet.Name

                Globals.ThisAddIn.Application.Sheets(SheetBack1).Select()
                Globals.ThisAddIn.Application.Sheets(SheetBack1).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Dim Sh5 As String = "SalesRegCol_SelLedgers"
                Try
                    CreatedShtName1 = ListOfSheetNames(Sh5)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = CreatedShtName1
                Catch ex As Exception

                End Try
                Transactions_Columnar()
            End If

        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Removes the sheet named by SheetFileName once the copies have been made.
            Globals.ThisAddIn.Application.Sheets(SheetFileName).Delete

            Try
                Globals.ThisAddIn.Application.Sheets(CreatedShtName).Select()
            Catch ex As Exception

            End Try
            ' Selected last so that, when both outputs were made, the selected-ledgers sheet is
            ' left active.
            Globals.ThisAddIn.Application.Sheets(CreatedShtName1).Select()
        Catch ex As Exception

        End Try

        ' Settings are restored even when a step above failed, since those steps catch their own
        ' errors.
        EndProgressBar()
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Cancel restores the same Excel settings that the OK path turns off.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' Both editions open the same topic; only the help file differs.
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "Columnar(SalesRegister).html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Columnar(SalesRegister).html")

            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' Shown modally, so this form waits until the tip window closes.
        Dim tipform As New Frm_TCAAT_TipOftheDay
        tipform.ShowDialog()
    End Sub

End Class
