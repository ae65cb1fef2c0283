''' <summary>
''' Drives the AutoArchive page over HTTP through PageClient and checks both the returned HTML and
''' rows in a local PostgreSQL database. Each instance, and so each test, gets its own
''' eight-character random suffix added to every last name it inserts or uploads, keeping rows from
''' other tests and earlier runs out of its assertions. The client loads the page when created and
''' each Post replaces its HTML, so each assertion reads the latest response. Tests need the web
''' server, the database and an SMTP log file named by SMTP_LOG to be running or present.
''' </summary>
Public Class AutoArchiveTests
    Private ReadOnly _id As String = Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly _client As New PageClient()

    Private Shared Function Sql(text As String, value As Object) As Object
        Using conn As New NpgsqlConnection("Host=localhost;Database=polst;Username=polst;Password=polst"), cmd As New NpgsqlCommand(text, conn)
            conn.Open()
            cmd.Parameters.AddWithValue("p", value)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Function Upload(ParamArray lastNames() As String) As String
        ' Every non-empty name gets the test's suffix and a padded lowercase first name, so a
        ' match depends on the upload trimming fields and comparing names case-insensitively; an
        ' empty name gives a blank line, which the upload skips.
        Return _client.Post("btnUpload", "LastName,FirstName,DateOfBirth" & vbLf & String.Join(vbLf, lastNames.Select(Function(n) If(n = "", "", $"{n}{_id}, ann ,1990-01-02"))))
    End Function

    ' Match matches one participant, None none, Twin two, Gone an archived one only.
    Private Function UploadMixedList() As Object
        ' RETURNING yields four IDs, and ExecuteScalar keeps only the first, which belongs to the
        ' Match row.
        Dim matchId = Sql("INSERT INTO participant (last_name, first_name, date_of_birth, archived_date) SELECT n || @p, 'Ann', '1990-01-02', a " &
                          "FROM (VALUES ('Match', NULL::timestamp), ('Twin', NULL), ('Twin', NULL), ('Gone', now())) v (n, a) RETURNING participant_id", _id)
        Upload("match", "None", "", "Twin", "Gone")
        Return matchId
    End Function

    Private Sub UploadTwoPages()
        Upload(Enumerable.Range(1, 12).Select(Function(n) $"Page{n:00}").ToArray())
    End Sub

    <Fact>
    Public Sub OpeningThePageDisablesArchive()
        Assert.Contains("type=""file"" name=""RadUpload1""", _client.Html)
        Assert.Matches("name=""btnArchive""[^>]*disabled", _client.Html)
    End Sub

    <Fact>
    Public Sub UploadListsOnlyTheSingleUnarchivedMatchAsMatching()
        UploadMixedList()
        Assert.Contains("match" & _id, _client.Grid("rgMatching"))
        For Each n In {"None", "Twin", "Gone"}
            Assert.DoesNotContain(n & _id, _client.Grid("rgMatching"))
            Assert.Contains(n & _id, _client.Grid("rgNonMatching"))
        Next
        Assert.DoesNotMatch("name=""btnArchive""[^>]*disabled", _client.Html)
    End Sub

    <Fact>
    Public Sub ArchiveArchivesTheMatchOnce()
        Dim matchId = UploadMixedList()
        Assert.Contains("Participants where archived successfully", _client.Post("btnArchive"))
        Assert.Equal(Environment.UserName, Sql("SELECT user_name FROM participant JOIN users ON user_id = archived_by " &
                     "WHERE participant_id = @p AND archive_type = 1 AND archived_date > now() - interval '1 minute'", matchId))
        Assert.Equal(2L, Sql("SELECT count(*) FROM participant WHERE last_name = @p AND archived_date IS NULL", "Twin" & _id))
        Assert.Contains("Error: ", _client.Post("btnArchive"))
        Assert.Contains("btnUpload", _client.Post("rgMatching", argument:="Page$1"))
    End Sub

    <Fact>
    Public Sub AnUnreadableListShowsAndMailsTheError()
        ' Counts the MESSAGE FOLLOWS markers in the SMTP log before and after, so exactly one new
        ' mail must be logged.
        Dim mails = Function() Regex.Matches(File.ReadAllText(Environment.GetEnvironmentVariable("SMTP_LOG")), "MESSAGE FOLLOWS").Count
        Dim before = mails()
        Assert.Contains("Error: ", _client.Post("btnUpload", "LastName,FirstName,DateOfBirth" & vbLf & "Smith,Ann,yesterday"))
        Assert.Contains("btnUpload", _client.Html)
        Assert.Equal(before + 1, mails())
    End Sub

    <Fact>
    Public Sub PagerShowsTheSecondPage()
        UploadTwoPages()
        _client.Post("rgNonMatching", argument:="Page$2")
        Assert.Contains("Page11" & _id, _client.Grid("rgNonMatching"))
    End Sub

    <Fact>
    Public Sub AjaxRebindsShowTheRowsLastBound()
        UploadTwoPages()
        _client.Post("RadAjaxManager1", argument:="RebindAndNavigate")
        Assert.Contains("Page11" & _id, _client.Grid("rgNonMatching"))
        _client.Post("RadAjaxManager1", argument:="Rebind")
        Assert.Contains("Page11" & _id, _client.Grid("rgNonMatching"))
    End Sub
End Class
