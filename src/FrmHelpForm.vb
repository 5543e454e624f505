' Opens a help file in the system help viewer, with this form as the parent window. Each public
' method reads the shared mode value gReHelpVal and one help-file path variable, then hands both
' to Help.ShowHelp. None of the methods keeps its own state, so the caller must set gReHelpVal and
' the path before calling. Each method differs from the others only in which path variable it
' passes.
Imports System.Windows.Forms

''' <summary>
''' Opens a product's help file, with each method using one help file variable.
''' </summary>
Public Class FrmHelpForm

    ''' <summary>
    ''' Does nothing, so help appears only when one of the methods below is called.
    ''' </summary>
    Private Sub FrmHelpForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' gReHelpVal 1 opens the table of contents and 2 opens the search page. Any other value shows
    ''' nothing, and errors from ShowHelp are swallowed. The methods below follow the same pattern.
    ''' </summary>
    Sub HelpFileLoad()
        Try
            ' gReHelpVal is read at the moment of the call, so a value set after the call has no
            ' effect on the window shown.
            If gReHelpVal = 1 Then
                ' Passing Me makes this form the owner of the help window. The empty string is the
                ' parameter argument, which TableOfContents does not use.
                Help.ShowHelp(Me, gReHelpFile, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                ' HelpNavigator.Find opens the viewer's search page instead of the contents tree.
                Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses gReHelpFile_BI. Any exception ShowHelp raises for this path is dropped by the empty
    ''' Catch, so the user sees no error.
    ''' </summary>
    Sub HelpFileLoad_BI()
        Try
            If gReHelpVal = 1 Then
                Help.ShowHelp(Me, gReHelpFile_BI, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                Help.ShowHelp(Me, gReHelpFile_BI, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same two branches, reading gReHelpFile_TS.
    ''' </summary>
    Sub HelpFileLoad_TS()
        Try
            If gReHelpVal = 1 Then
                Help.ShowHelp(Me, gReHelpFile_TS, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                Help.ShowHelp(Me, gReHelpFile_TS, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same two branches, reading gReHelpFile_eCPro.
    ''' </summary>
    Sub HelpFileLoad_eCPro()
        Try
            If gReHelpVal = 1 Then
                Help.ShowHelp(Me, gReHelpFile_eCPro, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                Help.ShowHelp(Me, gReHelpFile_eCPro, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Same two branches, reading gReHelpFile_TCPro.
    ''' </summary>
    Sub HelpFileLoad_TCPro()
        Try
            If gReHelpVal = 1 Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Sub HelpFileLoad_AutoTCE()
        Try
            If gReHelpVal = 1 Then
                ' Shares TCTgReHelpFile with HelpFileLoad_AutoTCP, so both open the same help
                ' file.
                Help.ShowHelp(Me, TCTgReHelpFile, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                Help.ShowHelp(Me, TCTgReHelpFile, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Matches HelpFileLoad_AutoTCE line for line, so editing TCTgReHelpFile changes what both
    ''' methods open.
    ''' </summary>
    Sub HelpFileLoad_AutoTCP()
        Try
            If gReHelpVal = 1 Then
                Help.ShowHelp(Me, TCTgReHelpFile, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                Help.ShowHelp(Me, TCTgReHelpFile, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads gReHelpFile_AutoeCPro, not gReHelpFile_eCPro, so the two eCPro methods can open
    ''' different files.
    ''' </summary>
    Sub HelpFileLoad_AutoECPro()
        Try
            If gReHelpVal = 1 Then
                Help.ShowHelp(Me, gReHelpFile_AutoeCPro, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                Help.ShowHelp(Me, gReHelpFile_AutoeCPro, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads Auto_sCAAT_gReHelpFile.
    ''' </summary>
    Sub HelpFileLoad_AutoSCAAT()
        Try
            If gReHelpVal = 1 Then
                Help.ShowHelp(Me, Auto_sCAAT_gReHelpFile, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                Help.ShowHelp(Me, Auto_sCAAT_gReHelpFile, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads eCTgReHelpFile, the only method here to use that variable.
    ''' </summary>
    Sub HelpFileLoad_AutoECE()
        Try
            If gReHelpVal = 1 Then
                Help.ShowHelp(Me, eCTgReHelpFile, HelpNavigator.TableOfContents, "")
            ElseIf gReHelpVal = 2 Then
                Help.ShowHelp(Me, eCTgReHelpFile, HelpNavigator.Find, "")
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
