' Fetches a ledger-wise voucher report from Tally, cleans the reply text, and fills DGV_Display
' with one row per DSPVCHDATE node. The reply comes from Response_TallyRequest after RequestXML is
' set from AIXMLRequest. Before parsing, the text loses question marks, double quotes, encoded
' line breaks, &quot; entities and Chr(5). Each ENVELOPE's fields are read into parallel
' ArrayLists, which are then joined by index into grid rows. Afterwards the sheet name is set and
' columns 6 and 3 are removed, so the grid must already have at least seven columns.
Imports Newtonsoft.Json
Imports WINCER_PF.Improved_UserInput
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports Mixpanel
Imports Microsoft.Win32.TaskScheduler
Imports System.Security.AccessControl
Imports WINCER_TAB.CustomTabControlctrl
Imports System.Media
Imports System.Text
Imports System.Net.Http
Partial Public Class Frm_AIAgent4TallyReports
    Inherits System.Windows.Forms.Form

    Private Sub ReadLedgerWiseTransactions()
        Dim Tallyapp As String = Nothing
        RequestXML = AIXMLRequest

        Try
            Tallyapp = Nothing
            Tallyapp = Response_TallyRequest()
            Try
                ' Each cleanup step has its own Try, so a Nothing reply, which throws on Replace,
                ' is skipped and the later steps still run.
                Tallyapp = Tallyapp.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' After this handler, execution still goes on to the parsing below, with Tallyapp
            ' possibly Nothing.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        Try
            Tallyapp = Tallyapp.Replace("""", "").Trim
        Catch ex As Exception
        End Try

        ' In Visual Basic, comparing a String to Nothing with = is also true for an empty string,
        ' so an empty reply ends the progress bar here as well.
        If Tallyapp = Nothing Then
            EndProgressBar()
        Else
            Try
                Dim Input As String = Tallyapp
                ' One pass removes encoded CR/LF pairs, single CR or LF entities and &quot;
                ' entities. The combined pair is listed first, so it is matched as one piece. For
                ' example, "A&#13;&#10;B" becomes "AB".
                Dim myRegex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = myRegex.Replace(Input, "")
                Tallyapp = result
            Catch ex As Exception
            End Try
        End If
        Try
            ' Chr(5) is a control character that XML 1.0 does not allow, so replacing it with a
            ' space keeps Load from rejecting the text.
            Tallyapp = Tallyapp.Replace(Chr(5), " ")
        Catch ex As Exception
        End Try
        ' Load the doucment in XML Document object
        Try
            Dim objDoc As New System.Xml.XmlDocument
            ' With no resolver, Load does not fetch external resources that the document refers
            ' to.
            objDoc.XmlResolver = Nothing

            Try
                objDoc.Load(New StringReader(Tallyapp))
            Catch ex As Exception
                ' If the text will not parse, it is handed to GetNewXMLFile and the document is
                ' loaded from test_Db.XML in the T_CAAT folder. If that load also fails, control
                ' goes to the outer Catch and no rows are added.
                GetNewXMLFile(Tallyapp)
                objDoc.Load(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML")
            End Try
            Try
                ' This runs after the document has been loaded, so it has no effect on the parsed
                ' data read below.
                Tallyapp = Tallyapp.Replace("&amp:", "&")
            Catch ex As Exception

            End Try


            Dim Vno As String = Nothing
            Dim VnoList As New ArrayList
            Dim VdbAcList As New ArrayList
            Dim VDbAc As String = Nothing
            Dim VtypeList As New ArrayList
            Dim VType As String = Nothing
            Dim VNarrList As New ArrayList
            Dim VNarr As String = Nothing

            Dim VDrAtList As New ArrayList
            Dim VDrAt As String = Nothing
            Dim VCrAtList As New ArrayList
            Dim VCrAt As String = Nothing
            Dim VCostCt As String = Nothing
            Dim VCostCtList As New ArrayList

            ' The XPath is absolute, so only a root element named ENVELOPE matches, and every
            ' field below is read as a direct child of it.
            For Each DspEInnernodes As XmlNode In objDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim j As Integer = 0
                Dim DspVDateNodes As XmlNodeList = DspEInnernodes.SelectNodes("DSPVCHDATE")
                For Each DspVDate As XmlNode In DspVDateNodes
                    Try
                        ' An empty date is added to VnoList as "-", like the other fields, so that
                        ' list has one entry per date node.
                        If DspVDate.InnerText <> "" Then
                            Vno = DspVDate.InnerText
                        Else
                            Vno = "-"
                        End If
                        VnoList.Add(Vno)
                    Catch ex As Exception
                    End Try
                Next
                ' Account names are added as they are, even when empty, unlike the date, type and
                ' narration lists.
                For Each DspAccVDnodes As XmlNode In DspEInnernodes.SelectNodes("DSPVCHLEDACCOUNT")

                    Try
                        VDbAc = DspAccVDnodes.InnerText

                        VdbAcList.Add(VDbAc)
                    Catch ex As Exception

                    End Try
                Next
                For Each DspVchType As XmlNode In DspEInnernodes.SelectNodes("DSPVCHTYPE")
                    Try
                        If DspVchType.InnerText <> "" Then
                            VType = DspVchType.InnerText
                        Else
                            VType = "-"
                        End If
                        VtypeList.Add(VType)
                    Catch ex As Exception
                    End Try
                Next
                For Each DspVchNarration As XmlNode In DspEInnernodes.SelectNodes("DSPEXPLVCHNUMBER")
                    Try
                        If DspVchNarration.InnerText <> "" Then
                            VNarr = DspVchNarration.InnerText
                            ' The first six characters are dropped, then the last character is
                            ' dropped after trimming. For example, "(No. :12)" becomes "12". Text
                            ' shorter than six characters throws, and that node adds nothing to
                            ' VNarrList.
                            VNarr = VNarr.Remove(0, 6)
                            VNarr = VNarr.Trim.Remove(VNarr.Trim.Length - 1)

                        Else
                            VNarr = "-"

                        End If
                        VNarrList.Add(VNarr)
                    Catch ex As Exception
                    End Try
                Next
                For Each DspVchDRAmount As XmlNode In DspEInnernodes.SelectNodes("DSPVCHDRAMT")
                    Try
                        VDrAt = DspVchDRAmount.InnerText

                        ' Every minus sign is stripped, so "-1500.00" is stored as "1500.00".
                        VDrAt = VDrAt.Replace("-", "")
                        VDrAtList.Add(VDrAt)
                    Catch ex As Exception
                    End Try
                Next
                For Each DspVchCRAmount As XmlNode In DspEInnernodes.SelectNodes("DSPVCHCRAMT")
                    Try
                        VCrAt = DspVchCRAmount.InnerText

                        VCrAtList.Add(VCrAt)
                    Catch ex As Exception
                    End Try
                Next
                Try
                    For Each DspVchCostCtgr As XmlNode In DspEInnernodes.SelectNodes("VCHLEDNARREXPLOSION")
                        Try
                            If DspVchCostCtgr.InnerText <> "" Then

                                VCostCt = DspVchCostCtgr.InnerText
                            Else
                                VCostCt = "-"
                            End If
                            VCostCtList.Add(VCostCt)
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception

                    ' This "-" is added only when SelectNodes itself throws, not for each missing
                    ' node.
                    VCostCt = "-"
                    VCostCtList.Add(VCostCt)
                End Try

                ' The number of rows follows the number of date nodes, and every other list is
                ' read at the same index i. An index past the end of a shorter list throws, the
                ' per-cell Catch absorbs it, and that cell stays empty.
                For i = 0 To DspVDateNodes.Count - 1
                    ' Each cell below addresses the row just added through RowCount - 1.
                    DGV_Display.Rows.Add()
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VnoList(i)
                    Catch ex As Exception

                    End Try

                    Try
                    Catch ex As Exception

                    End Try

                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = VdbAcList(i)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VtypeList(i)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VNarrList(i)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = VDrAtList(i)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = VCrAtList(i)
                    Catch ex As Exception
                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = VCostCtList(i)
                    Catch ex As Exception
                    End Try
                Next

            Next


        Catch ex As Exception
            ' A parse failure ends the progress bar, and control still reaches the column removal
            ' below.
            EndProgressBar()
        End Try
        SheetName2Display = "LedgerwiseTrans"
        ' Column 6 is removed before column 3 so that index 3 still names the original fourth
        ' column. Removing 3 first would shift the later columns left by one.
        DGV_Display.Columns.RemoveAt(6)
        DGV_Display.Columns.RemoveAt(3)
    End Sub


End Class
