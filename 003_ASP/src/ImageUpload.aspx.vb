Imports System.IO


Public Class Modules_Applications_Wizard_MapPageElements_ImageUpload
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected uploadImage As Global.System.Web.UI.WebControls.FileUpload
    Protected btnUpload As Global.System.Web.UI.WebControls.Button
    Protected directoryPhysicalPath As Global.System.Web.UI.WebControls.HiddenField
    Protected imagesSubFolder As Global.System.Web.UI.WebControls.HiddenField
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Every branch leaves scriptText either set or empty, and one startup script keyed
    ''' "UploadStatus" is registered at the end. If the wizard has no website path or images
    ''' subfolder, scriptText stays String.Empty, so no UploadSuccess or UploadFailure call reaches
    ''' the client.
    ''' </summary>
    Protected Sub btnUpload_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim scriptText As String = String.Empty

        If uploadImage.HasFile = False Then
            ' A missing file and a rejected extension give the client the same failure message.
            scriptText = String.Format("UploadFailure('{0}');", Resources.ManagerResources.EnterValidImageFile)
        Else
            Dim fileName As String = uploadImage.FileName

            ' Whether the upload is accepted depends only on the extension of the posted file
            ' name, checked by IsValidImageFile.
            If IsValidImageFile(fileName) = False Then
                scriptText = String.Format("UploadFailure('{0}');", Resources.ManagerResources.EnterValidImageFile)
            Else
                ' The folder is the wizard's web application folder, not what the page posts, so the file
                ' is written only there.
                Dim physicalPath As String = ESRI.ArcGIS.ADF.ApplicationBuilder.WizardState.Current.ApplicationModel.WebsitePhysicalPath
                Dim subfolder As String = ESRI.ArcGIS.ADF.ApplicationBuilder.WizardState.Current.ApplicationModel.ImagesSubFolder

                If String.IsNullOrEmpty(physicalPath) OrElse String.IsNullOrEmpty(subfolder) Then
                    ' It is possible for the page to put up this file upload control without this
                    ' information. 
                Else
                    ' The path is built by joining with backslashes, so "C:\site" and "images"
                    ' give "C:\site\images". Creating the folder when it is missing lets the first
                    ' upload into a new application succeed.
                    Dim imageFullPath As String = String.Format("{0}\{1}", physicalPath, subfolder)

                    If Directory.Exists(imageFullPath) = False Then
                        Directory.CreateDirectory(imageFullPath)
                    End If

                    ' The file keeps the name the client posted, so SaveAs replaces any file
                    ' already saved under that name in the images folder.
                    Dim fileFullPath As String = String.Format("{0}\{1}\{2}", physicalPath, subfolder, fileName)

                    ' Upload the file.
                    Dim vista As New WindowsVistaImpersonation
                    vista.Impersonate()

                    ' The Finally block undoes the impersonation even when SaveAs throws, so the
                    ' rest of the request does not run under the borrowed identity.
                    Try
                        uploadImage.SaveAs(fileFullPath)
                        ' The file name and the exception message are passed through
                        ' MakeStringJavascriptSafe because they are placed inside a single-quoted
                        ' JavaScript string literal.
                        scriptText = String.Format("UploadSuccess('{0}');", _
                                                    Utility.MakeStringJavascriptSafe(fileName))

                    Catch err As Exception
                        scriptText = String.Format("UploadFailure('{0}');", _
                                                    Utility.MakeStringJavascriptSafe(err.Message))

                    Finally
                        vista.UndoImpersonation()

                    End Try
                End If
            End If
        End If

        ' Display the status result.
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "UploadStatus", scriptText, True)
    End Sub


    ''' <summary>
    ''' The extension, leading dot included, is compared case-insensitively against the six listed
    ''' ones. "Logo.PNG" gives ".PNG", which matches ".png", so the result is True. "scan.tif" gives
    ''' ".tif", which is not in the list. A name with no extension gives "", which matches no entry.
    ''' </summary>
    Private Function IsValidImageFile(ByVal fileName As String) As Boolean
        ' Not all image types are read by IE - limit the images for now.
        Dim extension As String = Path.GetExtension(fileName)
        Dim validImageExtensions As String = ".jpg;.jpeg;.png;.gif;.bmp;.tiff"

        For Each ext As String In validImageExtensions.Split(";"c)
            If String.Compare(ext, extension, True) = 0 Then
                Return True
            End If
        Next

        Return False
    End Function
End Class
