' Builds and renders a page whose head sets charset, title, viewport and a full-height,
' non-scrolling layout, and whose body is a single iframe pointed at the Url value. A script in
' the body listens for postMessage events and ignores any not sent by that iframe. It forwards
' each message's data on a zero-delay timer as a "BlazorJsEvent" with a "message" attribute,
' raised through VWG.Events. The control tree is built in FrameworkInitialize, and data binding
' fills in the iframe source. The custom render method completes the script by writing the
' component ID between the literal's last static string and the closing script text.
Namespace ASP
Partial Public Class webcomponent_blazor_blazoraspx_aspx
    Inherits EnsinoBasico.BlazorASPX
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shared by every instance, so only the first constructor to run computes the dependency list.
    ''' </summary>
    Private Shared __initialized As Boolean

    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/WebComponent/Blazor/BlazorASPX.aspx"
        If Not __initialized Then
            ' A one-element array holding the page's own path; once wrapped, it is registered with
            ' the page in FrameworkInitialize.
            Dim dependencies As String() = New String(0) {}
            dependencies(0) = "~/WebComponent/Blazor/BlazorASPX.aspx"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlMeta
        Dim meta As System.Web.UI.HtmlControls.HtmlMeta = New System.Web.UI.HtmlControls.HtmlMeta()
        ' Set through IAttributeAccessor, which writes an arbitrary attribute name onto the
        ' rendered meta tag.
        CType(meta, System.Web.UI.IAttributeAccessor).SetAttribute("charset", "utf-8")
        Return meta
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlTitle
        Dim title As System.Web.UI.HtmlControls.HtmlTitle = New System.Web.UI.HtmlControls.HtmlTitle()
        Dim parser As System.Web.UI.IParserAccessor = title
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("InovarAlunos"))
        Return title
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As System.Web.UI.HtmlControls.HtmlMeta
        Dim meta As System.Web.UI.HtmlControls.HtmlMeta = New System.Web.UI.HtmlControls.HtmlMeta()
        meta.Name = "viewport"
        meta.Content = "width=device-width,initial-scale=1,maximum-scale=1,user-scalable=no"
        Return meta
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlHead
        ' Children are added in this order: the charset meta, the title, a comment literal, the
        ' viewport meta, and then the script include plus an inline style that makes html and body
        ' full height with body overflow hidden.
        Dim head As System.Web.UI.HtmlControls.HtmlHead = New System.Web.UI.HtmlControls.HtmlHead("head")
        Dim parser As System.Web.UI.IParserAccessor = head
        parser.AddParsedSubObject(Me.__BuildControl__control3())
        parser.AddParsedSubObject(Me.__BuildControl__control4())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    " & vbCrLf & "    <!-- Tell the browser to be responsive to screen width -->" & vbCrLf & "    "))
        parser.AddParsedSubObject(Me.__BuildControl__control5())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbCrLf & "    <script src=""Resources.Gizmox.WebGUI.Forms.Skins.CommonSkin.Interfaces.js.wgx"" type=""text/javascript""></script>" & vbCrLf & vbCrLf & "<style>" & vbCrLf & "  html {height:100%; }" & vbCrLf & "  body {height:100%; overflow:hidden;}" & vbCrLf & "</style>" & vbCrLf & vbCrLf & "  " & vbCrLf & vbTab & vbCrLf))
        Return head
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As System.Web.UI.DataBoundLiteralControl
        ' Two static strings and one bound slot render as static 0, bound 0, static 1, so the Url
        ' text lands directly after src= and before the frameborder line. The second static string
        ' ends inside an open CreateEvent(" call, which __Render__control1 completes.
        Dim literal As System.Web.UI.DataBoundLiteralControl = New System.Web.UI.DataBoundLiteralControl(2, 1)
        literal.SetStaticString(0, vbCrLf & "<body style=""margin: 0px; margin-top: 1px;"">" & vbCrLf & "<iframe " & vbCrLf & "        width=""100%"" " & vbCrLf & "        height=""100%"" " & vbCrLf & "        src=")
        literal.SetStaticString(1, vbCrLf & "        frameborder=""0"" " & vbCrLf & "        allow=""accelerometer; autoplay; clipboard-write; encrypted-media; gyroscope; picture-in-picture; web-share"" " & vbCrLf & "        allowfullscreen" & vbCrLf & vbTab & vbTab & "style=""background-color: white;"">" & vbCrLf & "</iframe>" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & " <script type=""text/javascript"">" & vbCrLf & vbCrLf & "window.addEventListener(""message"", (event) => {" & vbCrLf & "    var frame = document.getElementsByTagName(""iframe"")[0];" & vbCrLf & "    if (!frame || event.source !== frame.contentWindow)   return;" & vbTab & vbTab & vbCrLf & vbCrLf & "        onChildPostMessage(event.data);" & vbTab & vbTab & vbCrLf & "    }, false);" & vbCrLf & vbCrLf & "        function onChildPostMessage(msg) {" & vbCrLf & "            setTimeout(function () {" & vbCrLf & "                var objEvent = VWG.Events.CreateEvent(""")
        AddHandler literal.DataBinding, AddressOf Me.__DataBind__control6
        Return literal
    End Function

    ''' <summary>
    ''' Runs only when DataBinding fires on this literal; it converts Url using the current culture
    ''' and stores it in bound slot 0.
    ''' </summary>
    Public Sub __DataBind__control6(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim literal As System.Web.UI.DataBoundLiteralControl = CType(sender, System.Web.UI.DataBoundLiteralControl)
        literal.SetDataBoundString(0, System.Convert.ToString(Url, System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As webcomponent_blazor_blazoraspx_aspx)
        ' The culture is initialized before any child control is built.
        Me.InitializeCulture()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.__BuildControl__control2())
        parser.AddParsedSubObject(Me.__BuildControl__control6())
        ' Replacing normal child rendering with this delegate means the children appear only where
        ' __Render__control1 explicitly renders them.
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__Render__control1))
    End Sub

    Private Sub __Render__control1(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        __w.Write(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & "<html lang=""pt"">" & vbCrLf)
        ' Index 0 is the head and index 1 is the body literal, matching the order
        ' __BuildControlTree added them; reordering there would swap the output.
        parameterContainer.Controls(0).RenderControl(__w)
        parameterContainer.Controls(1).RenderControl(__w)
        ' Completes the CreateEvent(" string left open by the literal; with an ID of 12, the
        ' emitted call reads VWG.Events.CreateEvent("12", "BlazorJsEvent").
        __w.Write(CType(Me.PageContext, Gizmox.WebGUI.Forms.RegisteredComponent).ID)
        __w.Write(""", ""BlazorJsEvent"");" & vbCrLf & "                VWG.Events.SetEventAttribute(objEvent, ""message"", msg);" & vbCrLf & "                VWG.Events.RaiseEvents();" & vbCrLf & "            }, 0);" & vbCrLf & "        }; " & vbCrLf & "        </script>" & vbCrLf & vbCrLf & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The tree is built after base initialization and before the file dependencies are
        ' registered; request input validation is triggered last.
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -386461477
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Passes the request unchanged to the base implementation.
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
