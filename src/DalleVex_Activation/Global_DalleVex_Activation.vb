Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports Microsoft.Win32
Imports Newtonsoft.Json

Namespace DalleVex_Activation
    ''' <summary>
    ''' Client of the licence server (ServerUrls): the client details posted as JSON with the
    ''' machine ids, the POST transport, the update check and download, and removal of the stored
    ''' licence. The server decides; nothing here grants a licence.
    ''' </summary>
    Public Class Global_DalleVex_Activation
        Public Property NameOfClient As String
        Public Property SerialNumber As String
        Public Property RegEmailId As String
        Public Property RegPassword As String
        Public Property MotherBoard As String
        Public Property ProcessorID As String
        Public Property Version As String

        ''' <summary>The details of one activation request, as the activation forms name them.</summary>
        Public Class SerialKeyInfo
            Inherits Global_DalleVex_Activation
        End Class

        Public Function Client_Details(ByVal ClientName As String, ByVal Serial As String, ByVal EmailId As String, ByVal Password As String, ByVal myVersion As String) As SerialKeyInfo
            Dim info As New SerialKeyInfo With {.NameOfClient = ClientName, .SerialNumber = Serial, .RegEmailId = EmailId, .RegPassword = Password, .Version = myVersion}
            Try
                info.MotherBoard = cHardware.GetMotherBoardID()
                info.ProcessorID = cHardware.GetProcessorId()
            Catch ex As Exception
            End Try
            Return info
        End Function

        ''' <summary>Posts JSON; gives the reply body, or "" when the post fails or is refused.</summary>
        Public Async Function MakePostRequest(ByVal client As HttpClient, ByVal url As String, ByVal json As String) As Task(Of String)
            Try
                Dim response As HttpResponseMessage = Await client.PostAsync(url, New StringContent(json, Encoding.UTF8, "application/json"))
                If Not response.IsSuccessStatusCode Then Return ""
                Return Await response.Content.ReadAsStringAsync()
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Shared Function IsInternetAvailable() As Boolean
            Return System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
        End Function

        ''' <summary>Removes the stored licence (HKCU\Software\Reg_Key).</summary>
        Public Shared Sub Delete_Registry()
            Registry.CurrentUser.DeleteSubKeyTree("Software\" & GlobalVariable1.Reg_Key, False)
        End Sub

        ''' <summary>Asks the update service about this version; "" when it can't be reached.</summary>
        Public Shared Async Function Check_for_DalleVex_Updates() As Task(Of String)
            Using client As New HttpClient()
                Dim json As String = JsonConvert.SerializeObject(New With {.Version = GlobalVariable1.myVersion})
                Return Await New Global_DalleVex_Activation().MakePostRequest(client, ServerUrls.Updates, json)
            End Using
        End Function

        ''' <summary>Downloads the installer of the given version into the temp folder; gives its path.</summary>
        Public Shared Async Function DownloadAndInstallUpdate(ByVal url As String, ByVal version As String) As Task(Of String)
            Dim savefile As String = Path.Combine(Path.GetTempPath(), "T-CAAT_Setup_" & version & Path.GetExtension(New Uri(url).AbsolutePath))
            Using client As New HttpClient()
                File.WriteAllBytes(savefile, Await client.GetByteArrayAsync(url))
            End Using
            Return savefile
        End Function
    End Class

    ''' <summary>The update service's reply, with the download the start-up check offers.</summary>
    Public Class ApiResponse_Updates
        Inherits Ribbon1.ApiResponse
        Public Function AutoDownloadandInstall() As String
            Return Global_DalleVex_Activation.DownloadAndInstallUpdate(data.ServerUrlLink, data.ServerVersion).GetAwaiter().GetResult()
        End Function
        Public Function SilentDownloadAndInstall() As String
            Return AutoDownloadandInstall()
        End Function
    End Class
End Namespace
