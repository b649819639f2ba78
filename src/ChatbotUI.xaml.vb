Imports System.Net.Http
Imports System.Text
Imports System.Windows
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Sends each typed question to a chat completions service and shows the reply in the Conversation
''' box. The shared history list persists across clicks. The user turn is added before the request
''' and the assistant turn only on success, so a failed question stays in history and is resent with
''' the next one. The send button is disabled while a request is pending.
''' </summary>
Public Class ChatbotUI
    ' The whole conversation goes with each question, so the model sees the earlier turns
    Private ReadOnly history As New List(Of Object)

    Private Async Sub SendBtn_Click(sender As Object, e As RoutedEventArgs) Handles SendBtn.Click
        Dim question As String = InputText.Text.Trim()
        ' Input that is empty or only whitespace is ignored and never reaches history.
        If question = "" Then Exit Sub
        InputText.Clear()
        Conversation.AppendText("You: " & question & vbCrLf)
        history.Add(New With {.role = "user", .content = question})
        SendBtn.IsEnabled = False

        Try
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            Using client As New HttpClient()
                client.DefaultRequestHeaders.Add("Authorization", $"Bearer {GlobalData.OpenAIKey}")
                Dim jsonData = JsonConvert.SerializeObject(New With {.model = "gpt-4o-mini", .messages = history})
                Dim response = Await client.PostAsync("https://api.openai.com/v1/chat/completions", New StringContent(jsonData, Encoding.UTF8, "application/json"))
                response.EnsureSuccessStatusCode()
                ' Takes the first choice's message text; a reply without that shape throws and is
                ' shown as an error.
                Dim answer As String = JObject.Parse(Await response.Content.ReadAsStringAsync())("choices")(0)("message")("content").ToString().Trim()
                history.Add(New With {.role = "assistant", .content = answer})
                Conversation.AppendText("AI: " & answer & vbCrLf & vbCrLf)
            End Using
        Catch ex As Exception
            Conversation.AppendText("Error: " & ex.Message & vbCrLf & vbCrLf)
        End Try

        ' Reached after both success and failure, since the Catch above swallows the error.
        SendBtn.IsEnabled = True
        Conversation.ScrollToEnd()
    End Sub
End Class
