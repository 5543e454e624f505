' Contains the event handlers and the column-trimming routine for a form that works on the active
' Excel worksheet. Cancel closes the form and turns Excel's alerts and screen updating back on.
' Select Fields opens a modal picker and then rebuilds a text box from the shared
' SelectedFieldsToDisplay list. DeleteColumnsBAsedOnSelectedFields reads that same list, so it
' removes columns according to whatever the list holds when it runs. It removes each column in 1
' to 20 whose row-1 header is a known field name that the list lacks.
Imports System.Data.OleDb
Imports T_CAAT.GlobalVariable1
Imports Microsoft.Office.Interop

Partial Public Class Frm_GSTRelatedLedgers
    Inherits System.Windows.Forms.Form

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' Both settings belong to the whole Excel application, not to this form. They are switched
        ' back on after Close so that Excel does not stay silent and frozen once the form is gone.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' Opens the named topic page inside the help file named by TCAAT_gReHelpFile. Any
            ' exception is swallowed, so a failed help call never interrupts the form.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "GSTRelatedLedger.html")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btn_SelectFields_Click(sender As Object, e As EventArgs) Handles btn_SelectFields.Click
        Try
            Dim Frm2 As New Frm_GST_Related_Ledgers
            ' DisplayFields is raised only while the modal dialog is open and is lowered again
            ' once ShowDialog returns.
            Frm2.DisplayFields = True
            Frm2.ShowDialog()
            Frm2.DisplayFields = False

            ' The box is cleared, then each name is appended, preceded by a comma. With an empty
            ' list the box stays empty.
            txt_SelectedFields.Text = ""
            For intRow = 0 To SelectedFieldsToDisplay.Count - 1
                txt_SelectedFields.Text = txt_SelectedFields.Text & "," & SelectedFieldsToDisplay(intRow)
            Next
            ' A leading comma is removed from the joined names. For example, a list of "Parent"
            ' and "State" builds ",Parent,State", which becomes "Parent,State".
            txt_SelectedFields.Text = txt_SelectedFields.Text.TrimStart(","c)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Removes, from the active sheet, every column among the first 20 whose header is one of the
    ''' listed field names but is not in SelectedFieldsToDisplay. Columns whose headers are unknown,
    ''' and columns past 20, are kept.
    ''' </summary>
    Protected Sub DeleteColumnsBAsedOnSelectedFields()
        Try
            Dim cellValue As String = ""
            Dim intcolumnCount As Integer = 20

            ' The loop runs right to left because deleting a column shifts every column to its
            ' right one place left. Going downward, the columns still to be visited never move.
            ' Going upward, deleting column 3 would pull column 4 into slot 3 while the loop moved
            ' on to 4, so that column would be skipped.
            For intcolumnCount = 20 To 1 Step -1
                ' Only the header in row 1 decides the column's fate. A blank header, or a header
                ' not named in any Case, matches nothing, and the column stays.
                cellValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intcolumnCount).Value
                ' A header must equal a Case string exactly, and the same string must appear in
                ' SelectedFieldsToDisplay for the column to survive.
                Select Case cellValue
                    Case "Ledger Name"
                        If Not SelectedFieldsToDisplay.Contains("Ledger Name") Then
                            ' Deletion goes through Select and Selection. The user's selection on
                            ' the active sheet therefore moves to each deleted column, and the
                            ' outcome depends on which sheet is active.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "Parent"
                        If Not SelectedFieldsToDisplay.Contains("Parent") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "Primary Group"
                        If Not SelectedFieldsToDisplay.Contains("Primary Group") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "Address"
                        If Not SelectedFieldsToDisplay.Contains("Address") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "State"
                        If Not SelectedFieldsToDisplay.Contains("State") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "Country"
                        If Not SelectedFieldsToDisplay.Contains("Country") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "Business Style"
                        If Not SelectedFieldsToDisplay.Contains("Business Style") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    ' "Is GST Applicable" and "GST Applicable" are separate headers. Each one is
                    ' kept only when its own exact name is in the list.
                    Case "Is GST Applicable"
                        If Not SelectedFieldsToDisplay.Contains("Is GST Applicable") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "GST Applicable"
                        If Not SelectedFieldsToDisplay.Contains("GST Applicable") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "GST Registration Type"
                        If Not SelectedFieldsToDisplay.Contains("GST Registration Type") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "GST Type"
                        If Not SelectedFieldsToDisplay.Contains("GST Type") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "Party GSTIN"
                        If Not SelectedFieldsToDisplay.Contains("Party GSTIN") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "GST Duty Head"
                        If Not SelectedFieldsToDisplay.Contains("GST Duty Head") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "GST Type of Supply"
                        If Not SelectedFieldsToDisplay.Contains("GST Type of Supply") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "GST Nature of Supply"
                        If Not SelectedFieldsToDisplay.Contains("GST Nature of Supply") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "GST Appropriate To"
                        If Not SelectedFieldsToDisplay.Contains("GST Appropriate To") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    ' Balance columns follow the same rule as the text fields and are removed when
                    ' the list does not name them.
                    Case "Opening Balance"
                        If Not SelectedFieldsToDisplay.Contains("Opening Balance") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Case "Closing Balance"
                        If Not SelectedFieldsToDisplay.Contains("Closing Balance") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intcolumnCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' Shows the tip dialog modally. Unlike Cancel, this handler leaves Excel's alert and
        ' screen-updating settings untouched.
        Dim Frm As New Frm_TCAAT_TipOftheDay
        Frm.ShowDialog()
    End Sub
End Class
