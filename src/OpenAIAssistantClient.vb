' Sends one user message to a hosted assistant service over HTTP and stores the assistant's text
' reply in ResponseAsText. InteractWithAssistantAsync runs the steps in order: create a thread,
' post the message to it, start a run, poll until the run ends, then read the thread's messages.
' Each step needs the thread id, and polling also needs the run id, from the earlier calls, so the
' order cannot change. One shared HttpClient carries the auth headers, which are set on the first
' call.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports Newtonsoft.Json.Linq
Public Class OpenAIAssistantClient
    ''' <summary>
    ''' Stays Nothing until a reply has been read, and becomes an empty string if the thread holds
    ''' no assistant message.
    ''' </summary>
    Public ResponseAsText As String = Nothing
    Private ReadOnly APIbaseUrl As String = "https://api.openai.com/v1"
    Private ReadOnly client As HttpClient = New HttpClient()
    Public Async Function InteractWithAssistantAsync(userInput As String) As Task
        ' The check sets the headers only once per client, so repeated calls do not add a second
        ' beta header.
        If Not client.DefaultRequestHeaders.Contains("Authorization") Then
            client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", GlobalVariable1.OpenAIAPIKey)
            client.DefaultRequestHeaders.Add("OpenAI-Beta", "assistants=v2")
        End If
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim threadId = Await CreateThreadAsync()
        Await AddMessageAsync(threadId, userInput).ConfigureAwait(False)
        Dim runId = Await RunAssistantAsync(threadId).ConfigureAwait(False)
        Await WaitForRunToComplete(threadId, runId).ConfigureAwait(False)
        Await GetAssistantReply(threadId).ConfigureAwait(False)

    End Function

    Private Async Function CreateThreadAsync() As Task(Of String)
        Dim response = Await client.PostAsync(APIbaseUrl & "/threads", New StringContent("{}", Encoding.UTF8, "application/json"))
        Dim json = Await response.Content.ReadAsStringAsync()
        Return JObject.Parse(json)("id").ToString()
    End Function

    Private Async Function AddMessageAsync(threadId As String, message As String) As Task
        Dim body = New JObject()
        body.Add("role", "user")
        body.Add("content", message)
        Dim content = New StringContent(body.ToString(), Encoding.UTF8, "application/json")
        Dim response = Await client.PostAsync($"{APIbaseUrl}/threads/{threadId}/messages", content)
        response.EnsureSuccessStatusCode()
    End Function

    Private Async Function RunAssistantAsync(threadId As String) As Task(Of String)
        Dim body = New JObject()
        body.Add("assistant_id", GlobalVariable1.OpenAIAPIAuthKey)
        Dim content = New StringContent(body.ToString(), Encoding.UTF8, "application/json")
        Dim response = Await client.PostAsync($"{APIbaseUrl}/threads/{threadId}/runs", content)
        Dim json = Await response.Content.ReadAsStringAsync()
        Return JObject.Parse(json)("id").ToString()
    End Function

    Private Async Function WaitForRunToComplete(threadId As String, runId As String) As Task
        Dim status = ""
        Do
            ' Waits two seconds before each check, including the first, so every reply takes at
            ' least that long. There is no limit on the number of checks.
            Await Task.Delay(2000)
            Dim response = Await client.GetAsync($"{APIbaseUrl}/threads/{threadId}/runs/{runId}")
            Dim json = Await response.Content.ReadAsStringAsync()
            Dim obj = JObject.Parse(json)
            status = obj("status").ToString()

        Loop While status = "queued" OrElse status = "in_progress"

        ' Any status other than completed ends the wait with an exception that carries that status
        ' text.
        If status <> "completed" Then
            Throw New Exception("Run failed: " & status)
        End If
    End Function

    Private Async Function GetAssistantReply(threadId As String) As Task
        Dim response = Await client.GetAsync($"{APIbaseUrl}/threads/{threadId}/messages")
        Dim json = Await response.Content.ReadAsStringAsync()
        Dim messages = JObject.Parse(json)("data")

        Dim lastReply As String = ""
        ' Takes the first assistant entry in the order the service returns them, and reads only
        ' its first content part's text value.
        For Each msg In messages
            If msg("role").ToString() = "assistant" Then
                lastReply = msg("content")(0)("text")("value").ToString()
                Exit For
            End If
        Next
        Me.ResponseAsText = lastReply
    End Function

End Class
