' Sends one prompt to a chat-completions HTTP endpoint and returns the answer text, or a text
' starting with "Erreur IA : " on any failure. The constructor resolves the endpoint and the model
' once through Setting, and both can still be changed through Url and Model before Query runs.
' Query posts a JSON body on the shared HttpClient, with the key as a bearer token, and reads the
' first choice's content.
Imports System.Net.Http
Imports Newtonsoft.Json.Linq

Namespace IA

    ''' <summary>
    ''' Client of the AI chat service. The address comes from the environment variable MISTRAL_API_URL,
    ''' else from SYS_PARAMETRE "Mistral_Url", else the service's public address; the model from
    ''' MISTRAL_MODEL / "Mistral_Modele".
    ''' </summary>
    Public Class MistralService
        Public Const DefaultUrl As String = "https://api.mistral.ai/v1/chat/completions"
        Private ReadOnly Client As HttpClient
        Private ReadOnly ApiKey As String
        Public Property Url As String
        Public Property Model As String

        Public Sub New(Client As HttpClient, ApiKey As String)
            Me.Client = Client
            Me.ApiKey = ApiKey
            Url = Setting("MISTRAL_API_URL", "Mistral_Url", DefaultUrl)
            Model = Setting("MISTRAL_MODEL", "Mistral_Modele", "mistral-small-latest")
        End Sub

        Private Shared Function Setting(EnvName As String, Parameter As String, DefaultValue As String) As String
            Dim S As String = Environment.GetEnvironmentVariable(EnvName)
            ' The database lookup is skipped when General.Pold is Nothing. Any exception from it
            ' is swallowed, so construction never fails on settings, and an empty parameter falls
            ' through to DefaultValue.
            If String.IsNullOrEmpty(S) AndAlso General.Pold IsNot Nothing Then
                Try
                    S = General.Pold.GetParameter(Parameter, "")
                Catch
                End Try
            End If
            Return If(String.IsNullOrEmpty(S), DefaultValue, S)
        End Function

        ''' <summary>
        ''' The service's answer to Prompt, or "Erreur IA : …".
        ''' </summary>
        Public Async Function Query(Prompt As String) As Task(Of String)
            Dim Body As New JObject From {{"model", Model}, {"messages", New JArray(New JObject From {{"role", "user"}, {"content", Prompt}})}}
            Try
                Using Req As New HttpRequestMessage(HttpMethod.Post, Url)
                    Req.Headers.Authorization = New Headers.AuthenticationHeaderValue("Bearer", ApiKey)
                    Req.Content = New StringContent(Body.ToString, Text.Encoding.UTF8, "application/json")
                    Using Resp = Await Client.SendAsync(Req).ConfigureAwait(False)
                        Dim S As String = Await Resp.Content.ReadAsStringAsync.ConfigureAwait(False)
                        ' A non-success status is returned as text rather than thrown, with the
                        ' status number and the raw body, e.g. "Erreur IA : 401 " followed by the
                        ' service's message.
                        If Not Resp.IsSuccessStatusCode Then Return "Erreur IA : " & CInt(Resp.StatusCode) & " " & S
                        ' Gives Nothing when the reply has no choices[0].message.content token; a
                        ' body that is not JSON throws and lands in the Catch below.
                        Return JObject.Parse(S).SelectToken("choices[0].message.content")?.ToString
                    End Using
                End Using
            Catch ex As Exception
                Return "Erreur IA : " & ex.Message
            End Try
        End Function
    End Class

End Namespace
