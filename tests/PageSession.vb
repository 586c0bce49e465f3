''' <summary>A browser's session on the served page: keeps its cookie and posts back the form's fields of the last response.</summary>
Public Class PageSession
    Public Shared ReadOnly Url As String = Environment.GetEnvironmentVariable("PETTYCASH_URL")
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Public Html As String

    Public Sub Open(Optional ByVal query As String = "")
        Html = _client.GetStringAsync(Url & query).Result
    End Sub

    ''' <summary>Runs btnAdvSave with the form as it stands, changed by the name/value pairs given.</summary>
    Public Sub Save(ByVal ParamArray changes() As String)
        Dim form = Fields()
        For i As Integer = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        form("__EVENTTARGET") = "btnAdvSave"
        Html = _client.PostAsync(Url, New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
    End Sub

    ''' <summary>The value of an input, the textarea or the select, or the text of a span.</summary>
    Public Function Value(ByVal id As String) As String
        Dim span = Regex.Match(Html, "<span id=""" & id & """[^>]*>([^<]*)<")
        Return If(span.Success, WebUtility.HtmlDecode(span.Groups(1).Value), Fields()(id))
    End Function

    Private Function Fields() As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input [^>]*>")
            If Attribute(input.Value, "type") <> "button" Then form(Attribute(input.Value, "name")) = Attribute(input.Value, "value")
        Next
        Dim textArea = Regex.Match(Html, "<textarea name=""(\w+)""[^>]*>([^<]*)<")
        form(textArea.Groups(1).Value) = WebUtility.HtmlDecode(textArea.Groups(2).Value.TrimStart(ControlChars.Cr, ControlChars.Lf))
        Dim selected = Regex.Match(Html, "<option selected=""selected"" value=""(\w+)""")
        form("ddlMode") = If(selected.Success, selected.Groups(1).Value, "0")
        Return form
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(tag, "\b" & name & "=""([^""]*)""").Groups(1).Value)
    End Function
End Class
