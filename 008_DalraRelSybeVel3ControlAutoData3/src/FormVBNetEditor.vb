' Builds an editor form that, while being constructed, searches the running ACT application's
' plugins for a SybeVel manager and takes the application and framework from it. Only when that
' succeeds is an AutoDataScript created over a new AutoData3 control. Without the plugin it shows
' a message and closes the form, either at once or as soon as it loads.
' GetFieldDictionaryFromMutableEntity turns field descriptors into a colored dictionary that maps
' quoted display names, optionally as wildcards, to labels holding field name, type and string
' size.
Imports Act.UI
Imports Act.Framework
Imports Act.Framework.MutableEntities

Imports DalraRel.NetScript

Imports System.ComponentModel
Imports DalraRel.SybeVel6.Plugin.ActGlobal

Public Class FormVBNetEditor
    Private WithEvents m_oAutoDataControl As AutoData3
    Private m_oACTOpt As WrapperACTOpt
    Private m_oACTApp As ActApplication
    Private m_oACTFramework As ActFramework
    Private m_oActRegion As ActRegion
    ''' <summary>
    ''' Stays Nothing when no application was found.
    ''' </summary>
    Private m_oAutoDataScript As AutoDataScript

    Public Sub New()

        ' Dieser Aufruf ist erforderlich.
        Me.InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_oAutoDataControl = New AutoData3
        m_oAutoDataControl.PositionMode = AutoData3.enmPositionMode.CenterParent
        ' Must run before the script is created because it fills m_oACTApp.
        getACTApp()
        If Not m_oACTApp Is Nothing Then
            m_oAutoDataScript = New AutoDataScript(m_oACTApp, m_oAutoDataControl, m_oActRegion, True)
        End If

    End Sub

    Private Function GetFieldDictionaryFromMutableEntity(ByVal Name As String, ByVal aFieldDescriptor() As MutableEntityFieldDescriptor, ByVal bAsWildcards As Boolean, ByVal oImage As Image) As NetScript.ColoredDictionary
        Dim i As Integer
        Dim sDisplayName As String
        Dim sName As String
        Dim oColor As Color
        Dim oDictionary As NetScript.ColoredDictionary

        ' Wildcard dictionaries get a darker green so they can be told apart from plain field
        ' lists.
        If bAsWildcards Then
            oColor = Color.DarkOliveGreen
        Else
            oColor = Color.Green
        End If
        oDictionary = New NetScript.ColoredDictionary(Name, oColor, oImage)
        For i = 0 To aFieldDescriptor.Length - 1
            If bAsWildcards Then
                ' The doubled braces are literal braces, so display name Company becomes
                ' "{!Company}" with the quotes; without wildcards it becomes "Company".
                sDisplayName = String.Format("""{{!{0}}}""", aFieldDescriptor(i).DisplayName)
            Else
                sDisplayName = String.Format("""{0}""", aFieldDescriptor(i).DisplayName)
            End If

            Select Case aFieldDescriptor(i).ACTFieldType
                Case Database.FieldDataType.AppointmentState, Database.FieldDataType.String, _
                     Database.FieldDataType.CharString, Database.FieldDataType.Text, Database.FieldDataType.WideText, _
                     Database.FieldDataType.WideString

                    ' For string-like types a size attribute, when present, is appended. A field
                    ' COMPANY of type String with size 128 gives "COMPANY (String 128)".
                    If Not aFieldDescriptor(i).Attributes(GetType(StringSizeAttribute)) Is Nothing Then
                        sName = String.Format("{0} ({1} {2})", aFieldDescriptor(i).Name, aFieldDescriptor(i).ACTFieldType, CType(aFieldDescriptor(i).Attributes(GetType(StringSizeAttribute)), StringSizeAttribute).Size)
                    Else
                        sName = String.Format("{0} ({1})", aFieldDescriptor(i).Name, aFieldDescriptor(i).ACTFieldType)
                    End If
                Case Else
                    sName = String.Format("{0} ({1})", aFieldDescriptor(i).Name, aFieldDescriptor(i).ACTFieldType)
            End Select

            oDictionary.Add(sDisplayName, sName)
        Next
        Return oDictionary
    End Function ' GetFieldDictionaryFromMutableEntity

    Private Sub getACTApp()
        ' Reset first so that a failed lookup leaves both fields Nothing.
        m_oACTApp = Nothing
        m_oACTFramework = Nothing
        Try
            Dim oEnumerator As IEnumerator
            oEnumerator = ActApplication.Instance.PluginManager.GetEnumerator
            If Not (oEnumerator Is Nothing) Then
                ' Only the first SybeVelManager found is used.
                While oEnumerator.MoveNext
                    ' The first matching plugin ends the search.
                    If TypeOf oEnumerator.Current Is SybeVel6.Plugin.SybeVelManager Then
                        getACTOpt(oEnumerator.Current)
                        Exit While
                    End If
                End While
            End If
        Catch ex As Exception
            ' Exceptions are only shown; the missing-plugin check below still runs.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
        If m_oACTOpt Is Nothing Then
            MsgBox(ResAutoData.msgCantFindSybeVelPlugin, MsgBoxStyle.Information)
            ' When called from the constructor the window handle does not exist yet, so closing is
            ' deferred to the Load event.
            If Me.IsHandleCreated Then
                Me.Close()
            Else
                AddHandler Me.Load, AddressOf closeOnLoad
            End If
        End If
    End Sub

    Private Sub closeOnLoad(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub getACTOpt(ByVal obj As Object)
        m_oACTOpt = New WrapperACTOpt
        ' The application is taken from the plugin rather than from ActApplication.Instance.
        m_oACTOpt.ACTOpt = CType(obj, SybeVel6.Plugin.SybeVelManager)
        m_oACTApp = m_oACTOpt.ACTOpt.ACTApp
        m_oACTFramework = m_oACTApp.ActFramework
    End Sub

    Private Sub FormVBNetEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Every close, including the one after a missing plugin, reports OK to the caller of
        ' ShowDialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
