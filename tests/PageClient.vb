''' <summary>
''' Acts as a minimal browser for the WebForms page, loading it once when created and keeping the
''' latest HTML. Each Post sends back every hidden __ field from that HTML except the event target
''' and argument, names a btn control as the submit button and anything else as __EVENTTARGET, and
''' can attach a CSV as RadUpload1. Grid cuts one table out by id.
''' </summary>
Public Class PageClient
    Private ReadOnly _http As New HttpClient With {.BaseAddress = New Uri("http://localhost:8080/AutoArchive.aspx")}
    Public Html As String = _http.GetStringAsync("").Result

    Public Function Post(target As String, Optional csv As String = Nothing, Optional argument As String = "") As String
        Dim form As New MultipartFormDataContent From {{New StringContent(target), If(target.StartsWith("btn"), target, "__EVENTTARGET")}, {New StringContent(argument), "__EVENTARGUMENT"}}
        For Each m As Match In Regex.Matches(Html, "type=""hidden"" name=""(__(?!EVENTT|EVENTA)\w+)"" id=""\w+"" value=""([^""]*)""")
            form.Add(New StringContent(m.Groups(2).Value), m.Groups(1).Value)
        Next
        If csv IsNot Nothing Then form.Add(New ByteArrayContent(Text.Encoding.UTF8.GetBytes(csv)), "RadUpload1", "list.csv")
        Html = _http.PostAsync("", form).Result.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Public Function Grid(id As String) As String
        Return Regex.Match(Html, "id=""" & id & """.*?</table>", RegexOptions.Singleline).Value
    End Function
End Class
