' Keeps groups of export-option checkboxes in step, cleans and saves an XML string, and sorts a
' query table in the active Excel workbook. The select-all handlers set child boxes from code,
' which raises CheckedChanged but not Click, so the Click handlers do not cascade back.
' GetNewXMLFile and Sorting_Data rely on shared form state: pfFolderPath gives the output folder
' and CurrentSheetName the target sheet.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.XPath
Imports Microsoft.Office.Interop
Imports System.Diagnostics.Eventing
Imports Microsoft.VisualBasic.ApplicationServices
Imports Newtonsoft.Json
Imports System.Management
Imports Mixpanel
Imports System.Net.Http

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ticks Chk_SelectAll only when ledgers, groups and vouchers are all ticked. The other six
    ''' boxes that Chk_SelectAll controls are not checked here. Setting Chk_SelectAll from code
    ''' raises no Click event, so Chk_SelectAll_Click does not run and the child boxes keep their
    ''' state.
    ''' </summary>
    Private Sub Chk_Acc_Ledgers_Click(sender As Object, e As EventArgs) Handles Chk_Acc_Ledgers.Click, Chk_Acc_Groups.Click, Chk_Acc_Voucher.Click
        If Chk_Acc_Ledgers.Checked = True And Chk_Acc_Groups.Checked = True And Chk_Acc_Voucher.Checked = True Then
            Chk_SelectAll.Checked = True
        Else
            Chk_SelectAll.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Errors from the release are swallowed. GC.Collect runs in either case to collect any
    ''' remaining wrappers.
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
    ''' Writes XmlStr to test_Db.XML, leaving out every line that holds a UDF opening or closing
    ''' tag. A failed delete of the old file is ignored, so the later write decides whether the call
    ''' fails. A UDF element that spans several lines loses only its tag lines; its inner lines
    ''' stay.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        '<UDF:_LEDGER.Field Type="DOUBLE" ID="21000">0</UDF:_LEDGER.Field>
        'Step1 : Remove irrelevent UDF Data in xml 
        Try
            Try
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Dim xml_Data = XmlStr
            ' When separators overlap, Split uses the first one in the array that matches, so a
            ' CRLF pair is one break and adds no empty line.
            Dim temparr() As String = xml_Data.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim tempList As List(Of String) = New List(Of String)(temparr)
            ' Walks backwards so that RemoveAt does not shift indices that are still to be
            ' visited.
            For i = tempList.Count - 1 To 0 Step -1
                If tempList.Item(i).Contains("<UDF:") = True Or tempList.Item(i).Contains("</UDF:") = True Then
                    tempList.RemoveAt(i)
                End If
            Next

            ' An empty input still gives one empty line, so a file is written. Any error is
            ' passed on to the caller.
            IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", tempList)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets six accounting boxes, which is more than the three that Chk_Acc_Ledgers_Click checks.
    ''' </summary>
    Private Sub Chk_Acc_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Acc_SelectAll.CheckedChanged
        If Chk_Acc_SelectAll.Checked = True Then
            Chk_Acc_Ledgers.Checked = True
            Chk_Acc_Groups.Checked = True
            Chk_Acc_Voucher.Checked = True
            Chk_Acc_GroupSummary.Checked = True
            Chk_Acc_ExpenseLedgers.Checked = True
            Chk_GST_RelatedLedgers.Checked = True
        Else
            Chk_Acc_Ledgers.Checked = False
            Chk_Acc_Groups.Checked = False
            Chk_Acc_Voucher.Checked = False
            Chk_Acc_GroupSummary.Checked = False
            Chk_Acc_ExpenseLedgers.Checked = False
            Chk_GST_RelatedLedgers.Checked = False
        End If

    End Sub

    Private Sub Chk_GeneralInfo_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GeneralInfo_SelectAll.CheckedChanged
        If Chk_GeneralInfo_SelectAll.Checked = True Then
            Chk_CompanyInfo.Checked = True
            Chk_CompanyFeatures.Checked = True
            Chk_StatutoryInfo.Checked = True
        Else
            Chk_CompanyInfo.Checked = False
            Chk_CompanyFeatures.Checked = False
            Chk_StatutoryInfo.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' A CheckBox toggles Checked before it raises Click, so Checked here already holds the new
    ''' state. The handler then copies that state to all nine boxes.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then
            Chk_Acc_Ledgers.Checked = True
            Chk_Acc_Groups.Checked = True
            Chk_Acc_Voucher.Checked = True
            Chk_Acc_GroupSummary.Checked = True
            Chk_Acc_ExpenseLedgers.Checked = True
            Chk_GST_RelatedLedgers.Checked = True
            Chk_CompanyInfo.Checked = True
            Chk_CompanyFeatures.Checked = True
            Chk_StatutoryInfo.Checked = True
        Else
            Chk_Acc_Ledgers.Checked = False
            Chk_Acc_Groups.Checked = False
            Chk_Acc_Voucher.Checked = False
            Chk_Acc_GroupSummary.Checked = False
            Chk_Acc_ExpenseLedgers.Checked = False
            Chk_GST_RelatedLedgers.Checked = False
            Chk_CompanyInfo.Checked = False
            Chk_CompanyFeatures.Checked = False
            Chk_StatutoryInfo.Checked = False
        End If


    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim objFrm As New Frm_TCAAT_TipOftheDay
        objFrm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Sorts the first query table on sheet CurrentSheetName in ascending order. The key is column
    ''' C on Item_Configuration sheets and column B on all others. The key range and the selections
    ''' come from ActiveSheet, so that sheet must be the active one or Select fails.
    ''' </summary>
    Private Sub Sorting_Data()
        Dim col As String = Nothing
        If CurrentSheetName.Contains("Item_Configuration") Then
            col = "C"
        Else : col = "B"
        End If
        Globals.ThisAddIn.Application.ActiveSheet.Range(col & "2").Select()

        ' Clears old sort fields so that keys from an earlier sort do not remain as secondary
        ' keys.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName & "").QueryTables(1).Sort.SortFields.Clear()

        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName & "").QueryTables(1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(col & "2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

        End With


        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName & "").QueryTables(1).Sort
            ' Header xlYes keeps row 1 out of the sorted rows.
            .Header = Excel.XlYesNoGuess.xlYes
            .MatchCase = False
            .Orientation = Excel.Constants.xlBoth
            .SortMethod = Excel.XlSortMethod.xlPinYin
            .Apply()
        End With

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

End Class
