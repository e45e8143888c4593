''' <summary>
''' Keeps a separate registry of IAutoData controls for each of four Act regions (contact, group,
''' company, opportunity), each keyed by AutoDataName, and clicks a control's button by name in
''' whichever detail view is current. Controls are registered with addAutoDataControl.
''' InvokeAutoData chooses the registry that matches the view returned by
''' ActGlobal.getCurrentActView, and it reports problems through the error manager instead of
''' throwing. The Act application and its application state are held WithEvents, so loading a layout
''' empties the registry for that layout's region and logging off empties all four. The activate
''' methods only set a flag.
''' </summary>
Public Class AutoDataManager
    Implements IPlugin
    Implements IHasErrorManager

    ''' <summary>
    ''' The registries are independent, so the same AutoDataName can be held in several regions at
    ''' once, each pointing to a different control.
    ''' </summary>
    Private AutoDataContact As Dictionary(Of String, IAutoData)
    Private AutoDataGroup As Dictionary(Of String, IAutoData)
    Private AutoDataCompany As Dictionary(Of String, IAutoData)
    Private AutoDataOpportunity As Dictionary(Of String, IAutoData)

    Private oErrorManager As IErrorManager
    Private oActOpt As SybeVel5Manager
    ''' <summary>
    ''' WithEvents is required for the Handles clauses on AfterLogoff and on the layout events
    ''' below; without it those handlers never run.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication
    Private WithEvents oActApplicationState As Act.UI.ActApplicationState
    Private bActivated As Boolean

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    Public ReadOnly Property Activated() As Boolean Implements IPlugin.Activated
        Get
            Return bActivated
        End Get
    End Property

    ''' <summary>
    ''' If reading ApplicationState throws, the outer Catch shows a message box and none of the four
    ''' dictionaries is created.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVel5Manager)
        Try
            oActApp = actApp
            oActApplicationState = oActApp.ApplicationState
            oActOpt = actOpt

            ' A failure while creating the ErrorManager is swallowed here, so the dictionaries are
            ' still created but oErrorManager stays Nothing.
            Try
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If
            Catch ex As Exception
            End Try

            AutoDataContact = New Dictionary(Of String, IAutoData)
            AutoDataGroup = New Dictionary(Of String, IAutoData)
            AutoDataCompany = New Dictionary(Of String, IAutoData)
            AutoDataOpportunity = New Dictionary(Of String, IAutoData)

        Catch ex As Exception
            MsgBox("Fehler in AutoDataManager.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    Public Sub activate() Implements IPlugin.activate
        Try
            bActivated = True
        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.activate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    Public Sub deactivate() Implements IPlugin.deactivate
        Try
            bActivated = False
        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.deactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The flag always ends as True, whatever its value was before the call.
    ''' </summary>
    Public Sub reactivate() Implements IPlugin.reactivate
        Try
            Me.deactivate()
            Me.activate()
        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.reactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Registering a name that already exists in the same region replaces the earlier control, so
    ''' the last registration wins. A control whose region is not one of the four is silently
    ''' ignored. A Nothing argument throws when ActRegion is read, and the Catch reports it in a
    ''' message box.
    ''' </summary>
    Public Sub addAutoDataControl(ByVal oAutoData As IAutoData)
        Try
            Select Case oAutoData.ActRegion
                Case ActGlobal.ActRegion.Contact
                    ' The entry is removed first because Dictionary.Add throws an
                    ' ArgumentException on a duplicate key.
                    If AutoDataContact.ContainsKey(oAutoData.AutoDataName) = True Then
                        AutoDataContact.Remove(oAutoData.AutoDataName)
                    End If
                    AutoDataContact.Add(oAutoData.AutoDataName, oAutoData)

                Case ActGlobal.ActRegion.Group
                    If AutoDataGroup.ContainsKey(oAutoData.AutoDataName) = True Then
                        AutoDataGroup.Remove(oAutoData.AutoDataName)
                    End If
                    AutoDataGroup.Add(oAutoData.AutoDataName, oAutoData)

                Case ActGlobal.ActRegion.Company
                    If AutoDataCompany.ContainsKey(oAutoData.AutoDataName) = True Then
                        AutoDataCompany.Remove(oAutoData.AutoDataName)
                    End If
                    AutoDataCompany.Add(oAutoData.AutoDataName, oAutoData)

                Case ActGlobal.ActRegion.Opportunity
                    If AutoDataOpportunity.ContainsKey(oAutoData.AutoDataName) = True Then
                        AutoDataOpportunity.Remove(oAutoData.AutoDataName)
                    End If
                    AutoDataOpportunity.Add(oAutoData.AutoDataName, oAutoData)

                Case Else
                    ' do nothing
            End Select
        Catch ex As Exception
            MsgBox("Fehler in SybeVel5Manager.addAutoDataControl()" & vbNewLine & vbNewLine & ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' ClearError runs first, so after the call the error state describes only this call. Example:
    ''' in ContactDetailView, a name that was registered only for the Group region is not found in
    ''' AutoDataContact, and the "nicht gefunden" error is set.
    ''' </summary>
    Public Sub InvokeAutoData(ByVal name As String)
        Try
            ErrorManager.ClearError()

            Dim lvAutoData As Dictionary(Of String, IAutoData)
            Select Case ActGlobal.getCurrentActView(oActApp)
                Case ActGlobal.ActView.ContactDetailView
                    lvAutoData = Me.AutoDataContact
                Case ActGlobal.ActView.GroupDetailView
                    lvAutoData = Me.AutoDataGroup
                Case ActGlobal.ActView.CompanyDetailView
                    lvAutoData = Me.AutoDataCompany
                Case ActGlobal.ActView.OpportunityDetailView
                    lvAutoData = Me.AutoDataOpportunity
                Case Else
                    ' The current view is read a second time only to put its name into the
                    ' message. Any list or non-detail view stops here without clicking anything.
                    ErrorManager.SetError("Fehler in SybeVel5Manager.InvokeAutoData() - Kann nicht in der """ & ActGlobal.getCurrentActView(oActApp).ToString & """ ausgeführt werden.")
                    Exit Sub
            End Select
            ' This branch is reached only if the constructor failed before the dictionaries were
            ' created.
            If lvAutoData Is Nothing Then
                ErrorManager.SetError("Fehler in SybeVel5Manager.InvokeAutoData() - Keine AutoData-Controls gefunden.")
                Exit Sub
            End If

            If lvAutoData.ContainsKey(name) = True Then
                Dim lvAutoDataElement As IAutoData = lvAutoData.Item(name)
                ' Checking the Button first keeps a missing button from turning into a
                ' NullReferenceException. Instead it becomes a reportable error.
                If lvAutoDataElement.Button Is Nothing = False Then
                    lvAutoDataElement.Button.PerformClick()
                Else
                    ErrorManager.SetError("Fehler in SybeVel5Manager.InvokeAutoData() - Button des AutoData-Controls """ & name & """ nicht gefunden.")
                End If
            Else
                ErrorManager.SetError("Fehler in SybeVel5Manager.InvokeAutoData() - AutoData-Control """ & name & """ nicht gefunden.")

            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVel5Manager.InvokeAutoData()" & vbNewLine & vbNewLine & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' This handler, LayoutChanging and LayoutLoaded are subscribed but do no work. Of the layout
    ''' events, only LayoutLoading changes any state.
    ''' </summary>
    Private Sub oActApplicationState_LayoutChanged(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutChanged
        Try
        Catch ex As Exception
            MsgBox("Fehler in AutoDataManager.oActApplicationState_LayoutChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub oActApplicationState_LayoutChanging(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo, ByVal cea As System.ComponentModel.CancelEventArgs) Handles oActApplicationState.LayoutChanging
        Try
        Catch ex As Exception
            MsgBox("Fehler in AutoDataManager.oActApplicationState_LayoutChanging()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub oActApplicationState_LayoutLoaded(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutLoaded
        Try
        Catch ex As Exception
            MsgBox("Fehler in AutoDataManager.oActApplicationState_LayoutLoaded()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Clearing as the layout starts to load drops the controls of the outgoing layout of that
    ''' type, so the new layout's controls can register without mixing with stale ones. The other
    ''' regions' registries are left untouched.
    ''' </summary>
    Private Sub oActApplicationState_LayoutLoading(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutLoading
        Try
            Select Case layoutFileInfo.layoutType
                Case Act.UI.LayoutDesigner.LayoutType.Contact
                    AutoDataContact.Clear()
                Case Act.UI.LayoutDesigner.LayoutType.Group
                    AutoDataGroup.Clear()
                Case Act.UI.LayoutDesigner.LayoutType.Company
                    AutoDataCompany.Clear()
                Case Act.UI.LayoutDesigner.LayoutType.Opportunity
                    AutoDataOpportunity.Clear()
                Case Else
                    ' Nothing
            End Select

        Catch ex As Exception
            MsgBox("Fehler in AutoDataManager.oActApplicationState_LayoutLoading()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing all four registries after logoff keeps InvokeAutoData from clicking buttons that
    ''' belong to the previous session's layouts.
    ''' </summary>
    Private Sub oActApp_AfterLogoff(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.AfterLogoff
        Try
            AutoDataContact.Clear()
            AutoDataGroup.Clear()
            AutoDataCompany.Clear()
            AutoDataOpportunity.Clear()
        Catch ex As Exception
            MsgBox("Fehler in AutoDataManager.oActApp_AfterLogoff()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
End Class
