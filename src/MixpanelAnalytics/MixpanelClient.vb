' Sends analytics events and user-profile updates to Mixpanel's HTTP API. Each method builds a
' nested dictionary that carries the token given to the constructor and serializes it to JSON. It
' then Base64-encodes the UTF-8 bytes and posts them as the single form field "data" through the
' instance's one HttpClient. Any failure on that path, including a non-success status, surfaces as
' MixpanelException with the cause kept inside.
Imports System.Diagnostics.Eventing.Reader
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Namespace MixpanelAnalytics
Public Class MixpanelClient
    Private ReadOnly _token As String
    Private ReadOnly _httpClient As HttpClient

    Private Const MIXPANEL_API_URL As String = "https://api.mixpanel.com/track"

    Public Sub New(token As String)
        _token = token
        _httpClient = New HttpClient()
    End Sub

    Public Async Function TrackEventAsync(eventName As String, distinctId As String, Optional properties As Dictionary(Of String, Object) = Nothing) As Task
        Try

            ' The time entry is Unix seconds taken at call time, so each event is stamped when it
            ' is tracked rather than when Mixpanel receives it.
            Dim data As New Dictionary(Of String, Object) From {
                {"event", eventName},
                {"properties", New Dictionary(Of String, Object) From {
                    {"token", _token},
                    {"distinct_id", distinctId},
                    {"time", DateTimeOffset.UtcNow.ToUnixTimeSeconds()}
                }}
            }
            ' Caller properties are added after token, distinct_id and time. A key equal to one of
            ' those makes Add throw, and the Catch reports that as MixpanelException.
            If properties IsNot Nothing Then
                For Each prop In properties
                    CType(data("properties"), Dictionary(Of String, Object)).Add(prop.Key, prop.Value)
                Next
            End If

            Dim payload As String = JsonConvert.SerializeObject(data)
            Dim base64Payload As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(payload))

            Dim content As New FormUrlEncodedContent(New List(Of KeyValuePair(Of String, String)) From {
                New KeyValuePair(Of String, String)("data", base64Payload)
            })

            Dim response As HttpResponseMessage = Await _httpClient.PostAsync(MIXPANEL_API_URL, content)
            ' A non-2xx status throws here, so an HTTP rejection fails the call just as a network
            ' error does.
            response.EnsureSuccessStatusCode()
        Catch ex As Exception
            Throw New MixpanelException("Failed to track event", ex)
        End Try
    End Function

    Public Async Function SetUserProfileAsync(distinctId As String, properties As Dictionary(Of String, Object)) As Task
        Try
            ' Profile updates use $-prefixed top-level keys and pass the caller's properties
            ' dictionary whole under $set instead of merging it.
            Dim data As New Dictionary(Of String, Object) From {
            {"$token", _token},
            {"$distinct_id", distinctId},
            {"$set", properties}}
            Dim payload As String = JsonConvert.SerializeObject(data)
            Dim base64Payload As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(payload))

            Dim content As New FormUrlEncodedContent(New List(Of KeyValuePair(Of String, String)) From {
            New KeyValuePair(Of String, String)("data", base64Payload)
        })

            Dim response As HttpResponseMessage = Await _httpClient.PostAsync("https://api.mixpanel.com/engage", content)
            response.EnsureSuccessStatusCode()
        Catch ex As Exception
            Throw New MixpanelException("Failed to set user profile", ex)
        End Try
    End Function
End Class
End Namespace
