' Code-behind for the wizard's summary step: it attaches client click handlers to the Finish,
' Cancel and view-site controls that the page class builds, and reports its step ID as
' "SummaryStep" to the wizard base.
Imports ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer
Imports ESRI.ArcIMS.Manager.BusinessLogic
Imports System.Web
Imports System.Web.UI
Imports ESRI.ArcGIS.ADF.Web

Partial Public Class Modules_Applications_Wizard_SummaryStep
    Inherits ApplicationBuilderWizardStepBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Attributes are stored in view state, so setting them only on the first request keeps them on
    ''' later postbacks.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Set the onclick JavaScript for the Finish and Cancel buttons and the view-site check box.
        If IsPostBack = False Then
            Me.btnFinish.Attributes("onclick") = Me.FinishButtonJavascript
            Me.btnCancel.Attributes("onclick") = Me.CancelButtonJavascript

            Me.chkViewSite.Attributes("onclick") = "ToggleLaunchApplicationInNewWindow(this)"
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        MyBase.OnLoad(e)
        
    End Sub
    Public Overrides ReadOnly Property WizardStepID() As String
        Get
            Return "SummaryStep"
        End Get
    End Property


    Public Overrides Sub LoadFromModel(ByVal model As ADFWebApplication)

    End Sub
End Class
