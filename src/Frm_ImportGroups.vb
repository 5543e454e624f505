''' <summary>
''' Imports or updates account groups from the active sheet ("Group Name", "Parent" and, for an
''' update, "New Group Name" columns) into Tally, or saves the envelope as an XML file. Run by
''' Frm_importIntegratedMasters through PerformFunction, like the other master importers.
''' </summary>
Public Class Frm_ImportGroups
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, the envelope is written to a file under savePAth instead of being passed to
    ''' TallyPushData_Masters.
    ''' </summary>
    Public AsXMlData As Boolean = False
    Public savePAth As String = Nothing
    ''' <summary>
    ''' "Import" makes every group ACTION="Create"; any other value gives "Alter".
    ''' </summary>
    Public ActionType As String = Nothing

    Public Sub PerformFunction()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim nameCol As Integer = 0, parentCol As Integer = 0, newNameCol As Integer = 0
            Dim lastCol As Integer = ws.UsedRange.Columns.Count
            For c As Integer = 1 To lastCol
                ' Headers match by exact text in row 1. If a header repeats, the later column
                ' wins.
                Select Case CStr(ws.Cells(1, c).Value)
                    Case "Group Name" : nameCol = c
                    Case "Parent" : parentCol = c
                    Case "New Group Name" : newNameCol = c
                End Select
            Next
            ' Without a "Group Name" column nothing is built and no message is shown.
            If nameCol = 0 Then Exit Sub
            Dim action As String = If(ActionType = "Import", "Create", "Alter")
            Dim strXML As New System.Text.StringBuilder
            strXML.Append("<ENVELOPE>" & vbCrLf & "<HEADER>" & vbCrLf & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf & "</HEADER>" & vbCrLf)
            strXML.Append("<BODY>" & vbCrLf & "<IMPORTDATA>" & vbCrLf & "<REQUESTDESC>" & vbCrLf & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf & "</REQUESTDESC>" & vbCrLf & "<REQUESTDATA>" & vbCrLf)
            Dim lastRow As Integer = ws.UsedRange.Rows.Count
            For r As Integer = 2 To lastRow
                ' Appending "" turns an empty cell into "". Escape turns &, <, >, quotes and
                ' apostrophes into entities so they don't break the XML.
                Dim strName As String = Security.SecurityElement.Escape(CStr(ws.Cells(r, nameCol).Value & ""))
                If strName = "" Then Continue For
                Dim strParent As String = If(parentCol = 0, "", Security.SecurityElement.Escape(CStr(ws.Cells(r, parentCol).Value & "")))
                Dim strNewName As String = If(newNameCol = 0, "", Security.SecurityElement.Escape(CStr(ws.Cells(r, newNameCol).Value & "")))
                ' A group placed under Primary has no parent in the envelope.
                If strParent.Contains("Primary") Then strParent = ""
                strXML.Append("<TALLYMESSAGE xmlns:UDF='TallyUDF'>" & vbCrLf)
                strXML.Append("<GROUP NAME=""" & strName & """ ACTION=""" & action & """>" & vbCrLf)
                If strParent <> "" Then strXML.Append("<PARENT>" & strParent & "</PARENT>" & vbCrLf)
                strXML.Append("<LANGUAGENAME.LIST>" & vbCrLf & "<NAME.LIST TYPE=""String"">" & vbCrLf)
                ' On an alter, the NAME attribute names the existing group and the NAME element
                ' carries the new name. For example, "Sundry" with new name "Sundry Debtors" gives
                ' NAME="Sundry" and the element Sundry Debtors. A blank new name keeps the old
                ' one.
                strXML.Append("<NAME>" & If(action = "Alter" AndAlso strNewName <> "", strNewName, strName) & "</NAME>" & vbCrLf)
                strXML.Append("</NAME.LIST>" & vbCrLf & "<LANGUAGEID>1033</LANGUAGEID>" & vbCrLf & "</LANGUAGENAME.LIST>" & vbCrLf)
                strXML.Append("</GROUP>" & vbCrLf & "</TALLYMESSAGE>" & vbCrLf)
            Next
            strXML.Append("</REQUESTDATA>" & vbCrLf & "</IMPORTDATA>" & vbCrLf & "</BODY>" & vbCrLf & "</ENVELOPE>")
            If AsXMlData = True Then
                ' The timestamp goes down to seconds, so a second save within the same second
                ' finds the file already there, shows the message and leaves exitStatusG
                ' unchanged.
                Dim XMLPATH As String = savePAth + "\Groups_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"
                If System.IO.File.Exists(XMLPATH) = False Then
                    System.IO.File.WriteAllText(XMLPATH, strXML.ToString)
                    exitStatusG = True
                Else
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                TallyPushData_Masters(strXML.ToString, "Groups", True)
            End If
        Catch ex As Exception
            MessageBox.Show("Groups: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
End Class
