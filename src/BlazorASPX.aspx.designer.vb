Option Strict On
Option Explicit On


Namespace ASP
Partial Public Class webcomponent_blazor_blazoraspx_aspx

    '''<summary>
    '''Objeto Profile.
    '''</summary>
    '''<remarks>
    '''Objeto digitado com base na propriedade Profile em System.Web.HttpContext.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Propriedade SupportAutoEvents.
    '''</summary>
    '''<remarks>
    '''Propriedade auxiliar com base na propriedade SupportAutoEvents.
    '''Indica se a página dá suporte a manipulação de eventos automática.
    '''</remarks>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return false
        End Get
    End Property

    '''<summary>
    '''Objeto ApplicationInstance.
    '''</summary>
    '''<remarks>
    '''Objeto digitado com base na propriedade ApplicationInstance em System.Web.HttpContext.
    '''</remarks>
    Protected Overloads ReadOnly Property ApplicationInstance() As Global._global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,Global._global_asax)
        End Get
    End Property
End Class
End Namespace
