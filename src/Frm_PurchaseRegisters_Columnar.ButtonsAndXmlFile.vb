' Holds the button handlers and helper routines of the purchase-register columnar form. On OK, it
' checks that at least one output option is ticked and gathers the ticked ledger names. It then
' calls PurchaseRegistersColumnar and copies the resulting active sheet once for each chosen
' option. Each copy is renamed through ListOfSheetNames and filled by its transaction routine,
' after which the sheet named by SheetFileName is deleted. Excel alerts and screen updating stay
' off from validation to the end and are turned back on at each exit. Other helpers rewrite an XML
' export without its UDF lines, delete empty columns and map month numbers to short names.
Imports Microsoft.Office.Interop

Imports Microsoft.Office.Core

Imports System.IO

Imports System.Runtime.InteropServices

Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' GC.Collect runs in Finally, so a collection is forced whether or not the COM release
    ''' succeeded.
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

    ''' <summary>
    ''' Any existing output file is deleted first, and a failed delete is ignored. Any later
    ''' exception is also swallowed, so the file may end up absent with no error raised.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try

            Try
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then

                    File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End If
            Catch ex As Exception


            End Try

            ' vbCrLf is listed first so a CR-LF pair matches as one separator rather than
            ' producing an empty line between CR and LF.
            Dim splitStr = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim docline = New List(Of String)(splitStr)
            ' Walks backwards so RemoveAt never shifts lines not yet checked. The whole line is
            ' dropped if it contains a UDF tag anywhere: "<A>", "<UDF:X>1</UDF:X>", "</A>" becomes
            ' "<A>", "</A>".
            For i = docline.Count - 1 To 0 Step -1
                If docline(i).Contains("<UDF:") Or docline(i).Contains("</UDF:") Then
                    docline.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", docline)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Expects a two-digit, zero-padded month, so "03" gives "Mar". Anything else, such as "3" or
    ''' "13", falls through and is returned unchanged.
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
    ''' Steps from the used-range column count down to 1 so that deleting a column does not move
    ''' columns still to be checked. A CountA of 0 means the column has no non-empty cell.
    ''' </summary>
    Private Sub TL_DeleteColumn()
        Try

            For j As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                Dim colEmpty As Double
                colEmpty = Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(j))
                If colEmpty = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(j).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the same empty-column test and deletion order as TL_DeleteColumn.
    ''' </summary>
    Private Sub Del_EmpCol()
        Try

            For j As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1

                Dim colEmpty As Double
                colEmpty = Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(j))
                If colEmpty = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(j).EntireColumn.Delete()


                End If

            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim ReCreatedSheetName As String

        Try

            ' Stops before Excel settings are changed, so this early exit needs no restore.
            If Chk_Columnar4SelLedgers.Checked = False And Chk_Columnar4NotSelectedLedgers.Checked = False Then

                MessageBox.Show("Please select atleast one option from Display Results In.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try


        ' Stays off through the build and is restored on both the no-result exit and the normal
        ' end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            ' Cleared on every run so names from an earlier run do not remain. It is filled only
            ' in ledger mode and stays empty otherwise.
            Ary_ListOfSelectedLedgerNames.Clear()

            If Rb_Ledger.Checked = True Then
                For i = 0 To Chk_SelectLedger.CheckedItems.Count - 1 Step 1

                    Ary_ListOfSelectedLedgerNames.Add(Chk_SelectLedger.CheckedItems(i).ToString)

                Next
            End If

        Catch ex As Exception

        End Try

        Try
            PurchaseRegistersColumnar()

        Catch ex As Exception

        End Try
        ' With no result sheet built, nothing is copied from the active sheet.
        If SheetFileName = Nothing Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        ' The sheet active after the build is the source for both copies, so its name is kept
        ' before any copy changes the active sheet.
        ReCreatedSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        ''''''''''''''''''''''''''''''''''Columanar Format Data for Not Selected Ledgers''''''''''''''''''''''
        Try
            If Chk_Columnar4NotSelectedLedgers.Checked = True Then
                Globals.ThisAddIn.Application.Sheets("" & ReCreatedSheetName & "").Select()
                Dim CreatedSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.Sheets("" & CreatedSheetName & "").Select()

                ' Excel makes the copied sheet active, which is why the rename below targets
                ' ActiveSheet.
                Globals.ThisAddIn.Application.Sheets("" & CreatedSheetName & "").Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Dim CreateShtName_ForAllLedgers As String = "PurcRegColSum_CorrLedgers"
                Try
                    ' If naming fails, the copy keeps Excel's default name, and the transaction
                    ' routine still runs on it.
                    CreatedShtName = GlobalVariable1.ListOfSheetNames(CreateShtName_ForAllLedgers)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = CreatedShtName
                Catch ex As Exception
                End Try

                Transactions_Columnar4NotSelLedgers()


            End If
        Catch ex As Exception

        End Try
        '''''''''''''''''''''''''''''''Columanar Format Data For Selected Ledgers '''''''''''''''''''''''''
        Try
            If Chk_Columnar4SelLedgers.Checked = True Then
                ' Reselects the source because the previous block left the not-selected-ledgers
                ' copy active.
                Globals.ThisAddIn.Application.Sheets("" & ReCreatedSheetName & "").Select()
                Dim CreatedSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.Sheets("" & CreatedSheetName & "").Select()

                Globals.ThisAddIn.Application.Sheets("" & CreatedSheetName & "").Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Dim CreateShtName_SelLedgers As String = "PurcRegColSum_SelLedgers"
                Try
                    CreatedShtName1 = GlobalVariable1.ListOfSheetNames(CreateShtName_SelLedgers)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = CreatedShtName1
                Catch ex As Exception
                End Try
                Transactions_Columnar()


            End If
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The source sheet is deleted after both copies exist. DisplayAlerts is set false
            ' again so Excel does not ask for confirmation.
            Globals.ThisAddIn.Application.Sheets("" & SheetFileName & "").Delete()
            Try
                Globals.ThisAddIn.Application.Sheets("" & CreatedShtName & "").Select()
            Catch ex As Exception

            End Try
            ' Selected last, so when both sheets exist the selected-ledgers sheet ends up active.
            ' If it does not exist, the outer Catch absorbs the error.
            Globals.ThisAddIn.Application.Sheets("" & CreatedShtName1 & "").Select()

        Catch ex As Exception

        End Try

        GlobalVariable1.EndProgressBar()

        ' The form closes before the Excel settings are restored, and the restore still runs
        ' afterwards.
        Me.Close()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True


    End Sub

    ''' <summary>
    ''' Restores alerts and screen updating, since they may have been left off.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True


    End Sub

    ''' <summary>
    ''' TCAAT_Pro_SelectState picks which help file opens. The topic page is the same in both cases.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            If GlobalVariable1.TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, GlobalVariable1.gReHelpFile_TCPro, HelpNavigator.Topic, "Columnar(PurchaseRegister).html")
            Else
                Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "Columnar(PurchaseRegister).html")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the tip window modally, so the form waits until it is closed.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_QuickTip.Click
        Dim M_Frm_TCAAT_Tip As New Frm_TCAAT_TipOftheDay
        M_Frm_TCAAT_Tip.ShowDialog()
    End Sub
End Class
