Namespace Polst.BusinessLogic
    Friend Module Database
        ''' <summary>
        ''' Returns an already opened connection for the Polst connection string; each caller
        ''' disposes it with Using.
        ''' </summary>
        Function Open() As NpgsqlConnection
            Dim conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Polst").ConnectionString)
            conn.Open()
            Return conn
        End Function
    End Module

    Public Class ArchiveProvider
        ''' <summary>
        ''' As an iterator, it opens the reader and connection only on the first MoveNext and holds
        ''' both until enumeration ends or the enumerator is disposed, so each row is looked up as
        ''' it is yielded; a row with too few fields or a date not in yyyy-MM-dd form throws midway
        ''' through enumeration.
        ''' </summary>
        Public Iterator Function GetParticpantsToArchive(file As Stream) As IEnumerable(Of AutoArchiveParticipant)
            Using reader As New StreamReader(file), conn = Database.Open()
                ' Discards the header row.
                reader.ReadLine()
                Do Until reader.EndOfStream
                    ' Splits on every comma, with no handling of quoted fields.
                    Dim fields = reader.ReadLine().Split(","c)
                    If fields(0).Trim() = "" Then Continue Do
                    Dim p As New AutoArchiveParticipant With {.LastName = fields(0).Trim(), .FirstName = fields(1).Trim(),
                        .DateOfBirth = Date.ParseExact(fields(2).Trim(), "yyyy-MM-dd", CultureInfo.InvariantCulture)}
                    ' With no GROUP BY the aggregate always gives one row, which HAVING drops
                    ' unless exactly one unarchived, case-insensitive match exists; two matching
                    ' Twin rows give count 2, so no row and no ID.
                    Using cmd As New NpgsqlCommand("SELECT min(participant_id) FROM participant WHERE archived_date IS NULL AND lower(last_name) = lower(@last) " &
                            "AND lower(first_name) = lower(@first) AND date_of_birth = @dob HAVING count(*) = 1", conn)
                        cmd.Parameters.AddWithValue("last", p.LastName)
                        cmd.Parameters.AddWithValue("first", p.FirstName)
                        cmd.Parameters.AddWithValue("dob", p.DateOfBirth)
                        ' ExecuteScalar returns Nothing when HAVING dropped the row, which becomes
                        ' 0 here.
                        p.ParticipantID = If(cmd.ExecuteScalar(), 0)
                        p.Archivable = p.ParticipantID > 0
                    End Using
                    Yield p
                Loop
            End Using
        End Function
    End Class

    Public Class ParticipantProvider
        Public Sub ArchiveParticipants(participants As IEnumerable(Of AutoArchiveParticipant), archiveType As Polst.Enums.Archive,
                                       comment As String, modifiedBy As Integer, modifiedDate As Date)
            ' Updates every listed ID in one statement without checking Archivable or
            ' archived_date, so callers choose which entries to pass.
            Using conn = Database.Open(), cmd As New NpgsqlCommand("UPDATE participant SET archive_type = @type, archive_comment = @comment, " &
                    "archived_by = @by, archived_date = @date WHERE participant_id = ANY(@ids)", conn)
                cmd.Parameters.AddWithValue("type", CInt(archiveType))
                ' A Nothing comment is sent as DBNull.Value so the column is set to NULL.
                cmd.Parameters.AddWithValue("comment", If(CObj(comment), DBNull.Value))
                cmd.Parameters.AddWithValue("by", modifiedBy)
                cmd.Parameters.AddWithValue("date", modifiedDate)
                cmd.Parameters.AddWithValue("ids", participants.Select(Function(p) p.ParticipantID).ToArray())
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Public Class UserProvider
        Public Function GetUser(userName As String) As User
            Using conn = Database.Open(), cmd As New NpgsqlCommand("SELECT user_id FROM users WHERE user_name = @name", conn)
                cmd.Parameters.AddWithValue("name", userName)
                Dim id = cmd.ExecuteScalar()
                ' ExecuteScalar returns Nothing for an unknown user name, so the caller gets
                ' Nothing instead of a User.
                Return If(id Is Nothing, Nothing, New User With {.UserID = CInt(id)})
            End Using
        End Function
    End Class

    Public Class ErrorHandler
        Public Sub SendErrorEmail(ex As Exception)
            ' The parameterless SmtpClient takes its host and delivery settings from the
            ' application's mail configuration, and a failed send throws to the caller.
            Using client As New SmtpClient(), message As New MailMessage With {.Subject = "Error: " & ex.Message, .Body = ex.ToString()}
                message.To.Add(ConfigurationManager.AppSettings("ErrorEmailTo"))
                client.Send(message)
            End Using
        End Sub
    End Class
End Namespace
