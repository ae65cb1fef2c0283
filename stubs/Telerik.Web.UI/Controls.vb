' Stand-in for Telerik UI for ASP.NET AJAX, which no registry serves: only the members this site
' uses, built on ASP.NET's own controls.
Public Class RadAjaxManager
    Inherits Control
    Implements IPostBackEventHandler

    Public Event AjaxRequest As EventHandler(Of AjaxRequestEventArgs)

    ''' <summary>
    ''' Registers a plain postback reference, so AjaxRequest arrives on a full postback, unlike
    ''' Telerik, which sends it through an AJAX callback.
    ''' </summary>
    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Page.ClientScript.GetPostBackEventReference(Me, "")
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent AjaxRequest(Me, New AjaxRequestEventArgs With {.Argument = eventArgument})
    End Sub
End Class

Public Class AjaxRequestEventArgs
    Inherits EventArgs
    Public Property Argument As String
End Class

Public Class RadProgressManager
    Inherits Control
End Class

Public Class RadProgressArea
    Inherits Control
End Class

Public Class RadUpload
    Inherits FileUpload

    Public ReadOnly Property UploadedFiles As List(Of UploadedFile)
        Get
            Dim files As New List(Of UploadedFile)
            If HasFile Then files.Add(New UploadedFile With {.ContentLength = PostedFile.ContentLength, .InputStream = FileContent})
            Return files
        End Get
    End Property
End Class

Public Class UploadedFile
    Public ContentLength As Integer
    Public InputStream As Stream
End Class

Public Class RadGrid
    Inherits GridView

    Public Event ItemCommand As EventHandler(Of GridCommandEventArgs)
    Public ReadOnly Property MasterTableView As New GridTableView With {.Grid = Me}

    ' The rows last bound are kept in view state, so that Rebind shows them on a later postback.
    Protected Overrides Sub OnDataBinding(e As EventArgs)
        ViewState("Rows") = DataSource
        MyBase.OnDataBinding(e)
    End Sub

    ''' <summary>
    ''' Rebinds the kept rows, unlike Telerik, whose Rebind raises NeedDataSource to fetch data
    ''' again.
    ''' </summary>
    Public Sub Rebind()
        DataSource = ViewState("Rows")
        DataBind()
    End Sub

    Protected Overrides Sub OnRowCommand(e As GridViewCommandEventArgs)
        MyBase.OnRowCommand(e)
        RaiseEvent ItemCommand(Me, New GridCommandEventArgs(e))
    End Sub

    Protected Overrides Sub OnPageIndexChanging(e As GridViewPageEventArgs)
        PageIndex = e.NewPageIndex
        DataBind()
    End Sub
End Class

Public Class GridTableView
    Friend Grid As RadGrid
    Public ReadOnly SortExpressions As New List(Of String), GroupByExpressions As New List(Of String)

    Public Property CurrentPageIndex As Integer
        Get
            Return Grid.PageIndex
        End Get
        Set(value As Integer)
            Grid.PageIndex = value
        End Set
    End Property

    Public ReadOnly Property PageCount As Integer
        Get
            Return Grid.PageCount
        End Get
    End Property
End Class

Public Class GridCommandEventArgs
    Inherits CommandEventArgs

    Public Sub New(e As CommandEventArgs)
        MyBase.New(e)
    End Sub
End Class
