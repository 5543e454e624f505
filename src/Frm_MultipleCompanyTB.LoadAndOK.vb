' Fills the form's checklist with company names read from an ODBC data source. On OK, it picks the
' target Excel workbook and passes control to the ledger or group loaders. Load chooses a 32-bit
' or 64-bit DSN, reads ListOfCompanies, checks select-all, then calls the financial-year getters
' and ignores their errors. OK requires at least one checked company; for a new workbook it
' creates, saves and activates that file first. Most failure paths end the progress bar and turn
' Excel screen updating back on before they exit.
Imports System.Data.Odbc
Imports System.Collections
Imports System.Linq
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_Tab.CustomTabControl
Imports WINCER_PF
Imports Microsoft.Win32.TaskScheduler
Imports System.Math
Imports System.Runtime.CompilerServices

Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

    'To Load the form based on conditions.
    Private Sub Frm_MultipleCompanyTB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' QuickTip becomes "Consolidate" when the select-state flag is set, and the
        ' multiple-companies label otherwise.
        If GlobalVariable1.TCAAT_Pro_SelectState = True Then GlobalVariable1.QuickTip = "Consolidate" Else GlobalVariable1.QuickTip = "For Multiple Companies"

        'Added to make new option of Multy and Single entry - 31-Jul-2019
        Chk_Append.Visible = True
        chk_Consolidate.Visible = True

        chk_consCount.Visible = True

        Try
            Dim List_Companies As New ArrayList
            Dim List_Companies_No As New ArrayList
            chk_consCount.Checked = False

            'Added to Hind - 13May2022
            chk_consCount.Visible = False
            Cbo_OrderBy.SelectedIndex = 0

            Try
                Dim strcompany As String = Nothing
                Dim sCompanyNumber As String
                Dim odbcConn As New OdbcConnection
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matches the process bitness. For any other size the connection keeps no
                    ' connection string, so Open fails and the outer catch shows the not-opened
                    ' message.
                    If IntPtr.Size = 4 Then
                        odbcConn = New OdbcConnection("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        odbcConn = New OdbcConnection("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                odbcConn.Open()
                ' Only column 0, the name, goes into the checklist; the company number is selected
                ' but not used here.
                Dim odbcCmd As New OdbcCommand("Select $Name, $CompanyNumber from ListOfCompanies", odbcConn)
                Dim odbcReader As OdbcDataReader = odbcCmd.ExecuteReader()
                Do While odbcReader.Read
                    Clb_ListOfCompanies.Items.Add(odbcReader.Item(0))
                Loop
                odbcReader.Close()
                odbcConn.Close()
            Catch ex As Exception
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' This is reached only when the list filled without error, because each catch above
            ' exits first.
            chk_SelectAllCompanies.Checked = True
        Catch ex As Exception
            GlobalVariable1.HttpReplace()
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Please Select atleast one Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' The start and end lookups have separate Try blocks, so a failure in one does not skip
        ' the other, and neither failure stops the form from loading.
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception
        End Try
        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception
        End Try
    End Sub

    'Handles Click event on Ok button.
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' With nothing checked, the method restores Excel state and exits before it touches
            ' any workbook.
            If Clb_ListOfCompanies.CheckedItems.Count = 0 Then
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Please select atleast one company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                Dim Wb_Path As String
                If Rb_ActiveWorkbook.Checked = True Then
                    GlobalVariable1.TB_FilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                ElseIf Rb_NewWorkbook.Checked = True Then
                    '-------Added code to add a new workbook while selecting the radio button - 31-Jul-2019
                    Dim Wb_FileName As String = Nothing
                    ' For example, folder Reports and name TB give TB_FilePath Reports\TB.xlsx.
                    ' ChDir then makes that folder current before the new workbook is saved there
                    ' in Open XML format.
                    Wb_FileName = Txt_WorkBookName.Text + ".xlsx"
                    GlobalVariable1.TB_FilePath = Txt_FolderPath.Text + "\" + Wb_FileName
                    Dim Wb_NewPath As String = Txt_FolderPath.Text + "\"
                    ChDir(Wb_NewPath)
                    Dim WBNEW As Excel._Workbook = CType(Globals.ThisAddIn.Application.Workbooks.Add, Excel._Workbook)
                    WBNEW.SaveAs(Wb_NewPath + Wb_FileName, XlFileFormat.xlOpenXMLWorkbook)

                    ' Activate the new workbook
                    Globals.ThisAddIn.Application.Workbooks(Wb_FileName).Activate()

                    ' Get the full name of the active workbook
                    Dim activeWorkbookFullName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                End If

                ' With the active-workbook option this equals TB_FilePath. With neither option
                ' checked it is simply whichever workbook is active.
                Wb_Path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                ' Ledger-wise and grouped share one loader. The ledger-with-group test that
                ' follows is a separate If, not an Else branch.
                If Rb_LedgerWise.Checked = True Or Rb_Grouped.Checked = True Then
                    LoadGroupOrLedgerWiseDetails()
                End If

                If Rb_LedgerwithGroup.Checked Then
                    LoadLedgerWithGroupDetails()
                End If
            End If
        Catch ex As Exception
            ' Errors from the loaders or workbook creation are only shown; the Excel settings
            ' below are still restored.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This runs after every path, including caught exceptions, so Excel is not left with
        ' screen updating or alerts switched off.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Exit Sub
    End Sub

    'Handles Click event on Cancel button.
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The form closes before Excel settings are restored, and any exception here is silently
        ' discarded.
        Try
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
        End Try
    End Sub

End Class
