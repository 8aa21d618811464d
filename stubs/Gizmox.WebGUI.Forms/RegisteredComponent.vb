' Stand-in for Visual WebGUI's RegisteredComponent, which is not to be had here: only what the page calls.
' It is the component that hosts the page, named by the ID that the host puts in the request.
Namespace Gizmox.WebGUI.Forms
    Public Class RegisteredComponent
        Public ReadOnly Property ID As String

        Public Sub New(ByVal id As String)
            Me.ID = id
        End Sub
    End Class
End Namespace
