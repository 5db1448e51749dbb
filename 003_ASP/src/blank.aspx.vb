' Code-behind page class that gets read-write session access and exposes the request's profile and
' application object as specific types; its load handler does nothing.
Imports System.Web.SessionState

''' <summary>
''' IRequiresSessionState is a marker interface with no members, so listing it is all that session
''' access needs.
''' </summary>
Public Class Modules_Applications_Wizard_blank
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected form1 As System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            ' CType throws rather than returning Nothing if the profile is some other type.
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            ' This cast likewise fails if the running application object is not global_asax.
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
