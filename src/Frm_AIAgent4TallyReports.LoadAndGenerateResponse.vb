' Fetches an AI key when the form loads, then sends the typed request to an assistant client and
' shows the reply. Load reads the key and auth key from a server's JSON reply, stores them in
' GlobalVariable1, resets the status flags and buttons, and blocks generation when no key is held.
' Generate turns off Excel alerts and screen updating, runs the assistant, and copies its text
' into ResponseText and the response box. The preview, save and timer steps are enabled only after
' a successful reply.
Imports System.Net
Imports System.Net.Http
Imports System.Xml
Imports Newtonsoft.Json
Imports System.Net.Http.Headers
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography.X509Certificates
Imports T_CAAT.DalleVex_Activation

Partial Public Class Frm_AIAgent4TallyReports
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A failed key fetch leaves any key already stored in GlobalVariable1 in place, because the
    ''' values are only overwritten when a non-empty key arrives.
    ''' </summary>
    Private Async Sub Frm_AIAgent4TallyReports_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim keyData = Await GetOpenAIKeyAsync()
            ' On failure GetOpenAIKeyAsync returns a tuple of two Nothing strings, so this check
            ' skips the assignment.
            If Not String.IsNullOrEmpty(keyData.Item1) Then
                GlobalVariable1.OpenAIAPIKey = keyData.Item1
                GlobalVariable1.OpenAIAPIAuthKey = keyData.Item2
            End If

        Catch ex As Exception
        End Try
        GlobalVariable1.QuickTip = "AI-Powered Tally Report"
        GlobalVariable1.AI_PreviewResponse = Nothing
        Timer1.Stop()
        Lbl_ResponseText.Text = "     ✔ Tally is connected successfully and is ready for processing."
        GlobalVariable1.AIXMLStatus = "False"
        GlobalVariable1.AIInTallyReportStatus = "False"
        Btn_GenerateResponse.Enabled = True
        Btn_PreviewResponse.Enabled = False
        Btn_PreviewReport.Enabled = False
        Btn_SaveInExcel.Enabled = False
        ' This tests the stored global, not keyData, so a key kept from an earlier load still
        ' allows generation.
        If String.IsNullOrEmpty(GlobalVariable1.OpenAIAPIKey) Then
            Lbl_ResponseText.Text = "     ✖ Unable to retrieve the AI key. Please reopen this window and try again."
            Btn_GenerateResponse.Enabled = False
        End If

    End Sub

    Public Shared Async Function GetOpenAIKeyAsync() As Task(Of (String, String))
        Try
            Dim MandateKey As String = "YOUR_API_TOKEN"
            Dim apiUrl = ServerUrls.GPTAPICall & "?token=" & MandateKey & ""

            ' Make the API call with the built URL
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            ' The TLS 1.2 setting just above applies to the whole process, not only to this
            ' request.
            Dim response As String = Await ResponseFromUrl.GetStringAsync(apiUrl)

            ' Parse the response to get the API key
            Dim jsonResponse = Newtonsoft.Json.Linq.JObject.Parse(response)
            ' Both "key" and "authkey" must be in the reply, because a missing property gives
            ' Nothing and ToString then throws into the Catch below.
            Return (jsonResponse("key").ToString(), jsonResponse("authkey").ToString())

        Catch ex As Exception
            MessageBox.Show("Failed to retrieve OpenAI key: " & ex.Message)
            Return Nothing
        End Try
    End Function


    Private Async Sub Btn_GenerateResponse_Click(sender As Object, e As EventArgs) Handles Btn_GenerateResponse.Click
        PerformLimitedFunction()
        ' When DailyVerfication reads "False" after PerformLimitedFunction, the form closes
        ' without sending a request.
        If DailyVerfication = "False" Then

            Me.Close()
        Else
            ' These stay off after this handler; the preview and cancel handlers turn them back
            ' on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Timer1.Stop()
            Btn_PreviewResponse.Enabled = False
            Btn_PreviewReport.Enabled = False
            Btn_SaveInExcel.Enabled = False

            PRISAREX_PF.processThread.Show("Getting Response from AI Agent. Please wait for 10-15 seconds...")
            Try
                Dim assistantClient As New OpenAIAssistantClient()
                Await assistantClient.InteractWithAssistantAsync(Txt_NaturalLang2SQL.Text)
                ResponseText = assistantClient.ResponseAsText
                Txt_ResponseText.Text = ResponseText

                Lbl_ResponseText.Text = "     ✔ Your report is ready. You can export or preview the report."
                ' These steps run only after a reply arrives, so on failure the buttons stay
                ' disabled as set above.
                Timer1.Start()
                Btn_PreviewResponse.Enabled = True
                Btn_PreviewReport.Enabled = True
                Btn_SaveInExcel.Enabled = True
            Catch ex As Exception
                MessageBox.Show("Failed to get response from AI Agent: " & ex.Message)
            Finally
                ' Finally closes the wait window whether the request succeeded or threw.
                PRISAREX_PF.processThread.Close()
            End Try
        End If

    End Sub
End Class
