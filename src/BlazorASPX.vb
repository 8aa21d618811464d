Namespace EnsinoBasico
    ''' <summary>
    ''' Code-behind of ~/WebComponent/Blazor/BlazorASPX.aspx. The host opens the page with the Blazor app's address
    ''' in the query string's url and the ID of the Visual WebGUI component that hosts the page in id.
    ''' </summary>
    Public Class BlazorASPX
        Inherits System.Web.UI.Page

        Public Property Url As String
        Public Property PageContext As Object

        ' Automatic events are off, so the page handles its own Load and data-binds the iframe's src here.
        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            Url = Request.QueryString("url")
            PageContext = New Gizmox.WebGUI.Forms.RegisteredComponent(Request.QueryString("id"))
            DataBind()
        End Sub
    End Class
End Namespace
