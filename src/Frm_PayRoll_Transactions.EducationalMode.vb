' Asks the connected server whether it runs in educational mode and stores its answer in EduMode.
' RequestXML is filled first, and then Response_TallyRequest is called to get the reply. The reply
' is cleaned of encoded line breaks, quote entities and U+0005 characters before XmlDocument
' parses it. The RESULT text under ENVELOPE/BODY/DATA is copied into EduMode. Connection and parse
' errors show a message box and leave early, while other errors are swallowed.
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    Private Sub EducationalMode()
        Try

            Dim strResult As String = Nothing
            Try
                RequestXML = Nothing
                Try


                    ' The envelope asks for the $$LicenseInfo function with IsEducationalMode as
                    ' its only parameter.
                    RequestXML = "<ENVELOPE>" &
                               "<HEADER>" &
                               "<VERSION>1</VERSION>" &
                               "<TALLYREQUEST>Export</TALLYREQUEST>" &
                               "<TYPE>Function</TYPE>" &
                               "<ID>$$LicenseInfo</ID>" &
                               "</HEADER>" &
                               "<BODY>" &
                               "<DESC>" &
                               "<FUNCPARAMLIST>" &
                               "<PARAM>IsEducationalMode</PARAM>" &
                               "</FUNCPARAMLIST>" &
                               "</DESC>" &
                               "</BODY>" &
                               "</ENVELOPE>"

                    strResult = Nothing
                    strResult = Response_TallyRequest()
                    Try
                        ' If the reply is Nothing, this Replace throws and the error is swallowed,
                        ' so strResult stays Nothing for the check below.
                        strResult = strResult.Replace("?", "")
                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' In VB, a string compared with Nothing is also equal when it is "", so an empty
                ' reply exits here as well and EduMode keeps its earlier value.
                If strResult = Nothing Then
                    Exit Sub
                End If

                Try
                    Dim originalString As String = strResult
                    ' The CR+LF pair comes first in the pattern so that it is removed as one
                    ' match. Quote entities are removed, not decoded into quote characters.
                    Dim regexNewlineQuoteTab As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replacedString_newline_quote_tab As String = regexNewlineQuoteTab.Replace(originalString, "")
                    strResult = replacedString_newline_quote_tab

                Catch ex As Exception

                End Try

                Try
                    ' U+0005 is not a legal XML 1.0 character, so Load would reject it; a space
                    ' keeps the text parseable.
                    strResult = strResult.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim xDoc As XmlDocument = New XmlDocument()
                    xDoc.Load(New IO.StringReader(strResult))
                    Dim xNodeLst As XmlNodeList = xDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    For Each xNode As XmlNode In xNodeLst
                        Dim xnodlst2 As XmlNodeList = xNode.SelectNodes("DATA")
                        For Each xnod As XmlNode In xnodlst2

                            Try
                                ' With several DATA nodes the last RESULT wins. A DATA node with
                                ' no RESULT makes SelectSingleNode return Nothing, and the
                                ' InnerText access then throws and is skipped.
                                EduMode = xnod.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try
                        Next
                    Next
                Catch ex As Exception
                    ' Malformed XML ends here: the progress bar is closed and screen updating is
                    ' restored before leaving.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try


                EndProgressBar()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub


End Class
