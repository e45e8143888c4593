Namespace Patch
    ''' <summary>
    ''' Culture patch: sets the culture and UI culture named in the patch configuration on the
    ''' host's UI thread.
    ''' </summary>
    Public Class CulturePatchManager
        Inherits ErrorHandling.BaseErrorMessage

        Private m_oACTApp As Act.UI.ActApplication

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
        End Sub

        ''' <summary>
        ''' The cultures are set when the plug-in is loaded and after each logon.
        ''' </summary>
        Public Function IsACTEventCompatible(ByVal ACTEvent As enmACTEvent) As Boolean
            Return (ACTEvent And (enmACTEvent.OnLoad Or enmACTEvent.OnAfterLogOn)) <> 0
        End Function

        ''' <summary>
        ''' Sets the given cultures (names such as "de-DE"); an empty name leaves that culture as it is.
        ''' </summary>
        Public Sub DoPatches(ByVal sCurrentCulture As String, ByVal sCurrentUICulture As String)
            ClearError()
            Try
                If Not String.IsNullOrEmpty(sCurrentCulture) Then
                    Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(sCurrentCulture)
                End If
                If Not String.IsNullOrEmpty(sCurrentUICulture) Then
                    Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(sCurrentUICulture)
                End If
            Catch ex As Exception
                SetError(ex, ResPatchManager.txtCulturePatch)
            End Try
        End Sub

        ''' <summary>
        ''' The cultures in use, as text.
        ''' </summary>
        Public ReadOnly Property CurrentCultureInfo() As String
            Get
                Return String.Format("CurrentCulture: {0}{2}CurrentUICulture: {1}", Threading.Thread.CurrentThread.CurrentCulture.Name,
                                     Threading.Thread.CurrentThread.CurrentUICulture.Name, vbNewLine)
            End Get
        End Property

        Public Sub ShowCultureInfos()
            MsgBox(CurrentCultureInfo, MsgBoxStyle.Information, ResPatchManager.txtCulturePatch)
        End Sub
    End Class
End Namespace
