' Lets a user upload a file, shows the participants read from it in two grids (archivable and
' not), and archives the archivable ones on request. The upload handler parses the file through
' ArchiveProvider and caches the whole list in session under one key. Both grids are then bound
' from that list. Grid commands and the archive button read the same session list back, so an
' upload must come before archiving. The archive button starts disabled on first load and is
' enabled only when a bind finds at least one archivable participant.
Partial Class Apps_Archive_AutoArchive
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Session key shared by every handler; the entry is cleared on first load so a list from an
    ''' earlier visit does not reappear.
    ''' </summary>
    Private _SessionVarName As String = "autoArchiveParticipants"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Session(_SessionVarName) = Nothing
            Me.btnArchive.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Client-raised ajax request: "Rebind" drops sorting and grouping and rebinds both grids,
    ''' "RebindAndNavigate" also moves to the last page, and any other argument does nothing.
    ''' </summary>
    Protected Sub RadAjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.Web.UI.AjaxRequestEventArgs) Handles RadAjaxManager1.AjaxRequest
        If e.Argument = "Rebind" Then
            rgMatching.MasterTableView.SortExpressions.Clear()
            rgMatching.MasterTableView.GroupByExpressions.Clear()
            rgMatching.Rebind()

            rgNonMatching.MasterTableView.SortExpressions.Clear()
            rgNonMatching.MasterTableView.GroupByExpressions.Clear()
            rgNonMatching.Rebind()


        ElseIf e.Argument = "RebindAndNavigate" Then

            rgMatching.MasterTableView.SortExpressions.Clear()
            rgMatching.MasterTableView.GroupByExpressions.Clear()

            'Go to the last page
            rgMatching.MasterTableView.CurrentPageIndex = rgMatching.MasterTableView.PageCount - 1

            ' PageCount still comes from the previous bind, so with 3 pages the index is set to 2
            ' before rebinding.
            rgMatching.Rebind()

            rgNonMatching.MasterTableView.SortExpressions.Clear()
            rgNonMatching.MasterTableView.GroupByExpressions.Clear()

            'Go to the last page
            rgNonMatching.MasterTableView.CurrentPageIndex = rgNonMatching.MasterTableView.PageCount - 1

            rgNonMatching.Rebind()

        End If
    End Sub

    Protected Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click

        Try
            Dim results As List(Of Polst.Model.AutoArchiveParticipant)

            If RadUpload1.UploadedFiles.Count > 0 Then

                Dim f As Telerik.Web.UI.UploadedFile = RadUpload1.UploadedFiles(0)

                Dim bytes As Byte()
                ' ReDim takes an upper bound, so this allocates ContentLength + 1 bytes; the
                ' MemoryStream below covers only the first ContentLength of them.
                ReDim bytes(f.ContentLength)

                f.InputStream.Read(bytes, 0, f.ContentLength)
                Dim ap As New Polst.BusinessLogic.ArchiveProvider
                results = ap.GetParticpantsToArchive(New MemoryStream(bytes, 0, f.ContentLength)).ToList()

                ' Cached so later postbacks can rebind or archive without parsing the file again.
                Session(_SessionVarName) = results

                BindGrids(results)

            End If
        Catch tx As Threading.ThreadAbortException
        Catch ex As Exception
            Me.lblMessage.Visible = True
            Me.lblMessage.Text = "Error: " + ex.Message

            Dim errHandler As Polst.BusinessLogic.ErrorHandler = New Polst.BusinessLogic.ErrorHandler
            ' The error is emailed after the user has been shown its message.
            errHandler.SendErrorEmail(ex)
        End Try


    End Sub

    Private Sub BindGrids(participants As List(Of Polst.Model.AutoArchiveParticipant))
        Dim matching = participants.Where(Function(p) p.Archivable).ToList()
        Me.rgMatching.DataSource = matching

        ' Nothing in this method sets the button back to disabled.
        If (matching.Count() > 0) Then
            Me.btnArchive.Enabled = True
        End If


        Me.rgNonMatching.DataSource = participants.Where(Function(p) Not p.Archivable).ToList()
        ' Page-level DataBind binds both grids with the sources set above.
        Me.DataBind()
    End Sub


    ''' <summary>
    ''' With no session list (no upload yet, or after archiving) the grids bind to an empty list.
    ''' </summary>
    Protected Sub Grids_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles rgNonMatching.ItemCommand, rgMatching.ItemCommand
        ' Rebind the grid when a command is fired as this will
        ' ensure the state of the grid has not changed
        ' thereby preventing a "suprise" postback

        BindGrids(If(Session(_SessionVarName), New List(Of Polst.Model.AutoArchiveParticipant)))
    End Sub

    Protected Sub btnArchive_Click(sender As Object, e As EventArgs) Handles btnArchive.Click

        Try
            ' Re-filters the cached upload rather than reading the grid rows; a missing session
            ' entry makes this line throw, which the catch below reports.
            Dim matching = CType(Session(_SessionVarName), List(Of Polst.Model.AutoArchiveParticipant)).Where(Function(p) p.Archivable).ToList()

            Dim provider As New Polst.BusinessLogic.ParticipantProvider
            Dim userProv As New Polst.BusinessLogic.UserProvider()
            ' The current login name is looked up to get the UserID recorded as the modifier.
            Dim modifier = userProv.GetUser(System.Web.HttpContext.Current.User.Identity.Name)

            'archive all the participants that are found to be safe to archive
            provider.ArchiveParticipants(matching, Polst.Enums.Archive.AutoMultiple, Nothing, modifier.UserID, Date.Now)

            ' Removing the entry and binding an empty list clears both grids, so a second click
            ' has no list to archive.
            Session.Remove(_SessionVarName)
            BindGrids(New List(Of Polst.Model.AutoArchiveParticipant))

            Me.lblMessage.Visible = True
            Me.lblMessage.Text = "Participants where archived successfully"

        Catch ex As Exception
            Me.lblMessage.Visible = True
            Me.lblMessage.Text = "Error: " + ex.Message

            Dim errHandler As Polst.BusinessLogic.ErrorHandler = New Polst.BusinessLogic.ErrorHandler
            errHandler.SendErrorEmail(ex)
        End Try
    End Sub
End Class
