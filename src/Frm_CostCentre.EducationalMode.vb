' Asks Tally whether it is running in educational mode and stores the answer in the form's EduMode
' field. EducationalMode sets the shared RequestXML envelope, gets the reply from
' Response_TallyRequest, cleans it, parses it as XML and reads the RESULT under each
' /ENVELOPE/BODY/DATA node.
Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports Mixpanel
Imports itextsharp.text.pdf
Imports System.Xml
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.TaskScheduler
Imports WINCER_PF
Imports System.IO
Imports System.Data.Odbc
Imports System.Drawing.Drawing2D
Imports System.ServiceProcess
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form


    Private Sub EducationalMode()
        Try
            Dim Str As String
            Str = Nothing
            RequestXML = Nothing
            Try
                ' The envelope asks Tally to export the $$LicenseInfo function with the
                ' IsEducationalMode parameter.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>IsEducationalMode</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"

                Str = Nothing
                Str = Response_TallyRequest()
                Try
                    ' Question marks are removed from the reply before parsing; if Str is Nothing
                    ' the exception is swallowed.
                    Str = Str.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed request shows a message, turns Excel screen updating back on and leaves
                ' EduMode unchanged.
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True : Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' An empty or missing reply exits here, so EduMode is left unchanged and
            ' EndProgressBar is not called.
            If Str = Nothing Then Exit Sub
            Try
                ' Chr(5) is not allowed in XML 1.0, so it would make Load throw if left in.
                Str = Str.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xmldoc As XmlDocument = New XmlDocument
                xmldoc.Load(New IO.StringReader(Str))
                Dim xmlnode As XmlNodeList
                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                For Each var As XmlNode In xmlnode
                    Dim xmlnodelist As XmlNodeList = var.SelectNodes("DATA")
                    For Each Group As XmlNode In xmlnodelist
                        Try
                            ' With several DATA nodes the last RESULT wins, and a DATA node
                            ' without RESULT throws and is skipped.
                            EduMode = Group.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception

                        End Try
                    Next
                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True : Exit Sub
            End Try
            EndProgressBar()
        Catch ex As Exception

        End Try
    End Sub
End Class
