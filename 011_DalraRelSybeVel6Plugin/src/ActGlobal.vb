' Provides shared helpers for a plug-in hosted by the ACT! application: it maps the host's current
' view and view name to local enums, resolves localized region, field, list and menu names from
' ResSybeVel, reads field descriptors into combo and list boxes, and shows contact, group, company
' or opportunity lists in the host UI. A single shared field holds the host's product version.
' setACTVersion or getACTVersion must fill that field before GetListOfRefAssemblies or
' getRefAssemblyFolder run; otherwise both show a "Missing Act! version." box and fall back.
' compareVersion decides whether assembly names are rewritten to absolute paths under a common
' application-data folder.
Imports System.Text
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports Act.Shared.Windows.Forms
Imports Act.Shared.Diagnostics
Imports Act.UI
Imports Act.Shared.Collections
Imports Act.Framework.MutableEntities
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities
Imports Act.Framework.Database
Imports Act.Framework

Public Class ActGlobal

#Region "Enumerationen"
    ''' <summary>
    ''' Declaration order fixes the values: File is 0 and UNKNOWN is 12.
    ''' </summary>
    Public Enum ActMenus
        File
        Edit
        View
        Lookup
        Contacts
        Groups
        Schedule
        Write
        Reports
        Tools
        Window
        Help
        UNKNOWN
    End Enum

    ''' <summary>
    ''' The values are 0 to 2 in declaration order.
    ''' </summary>
    Public Enum ActList
        currentEntity
        currentList
        completeList
    End Enum

    ''' <summary>
    ''' Contact to Product take 0 to 4. UNKNOWN is set to 10, so adding members after Product does
    ''' not change its value as long as fewer than six are added.
    ''' </summary>
    Public Enum ActRegion
        Contact
        Group
        Company
        Opportunity
        Product
        UNKNOWN = 10
    End Enum

    ''' <summary>
    ''' The member names are compared as text with TypeName of a view object in getCurrentActView
    ''' and getActView. Renaming a member therefore stops that view from being recognized, and the
    ''' lookup returns UNKNOWN.
    ''' </summary>
    Public Enum ActView
        ContactDetailView
        ContactListView
        GroupDetailView
        GroupListView
        CompanyDetailView
        CompanyListView
        OpportunityDetailView
        OpportunityListView
        CalendarView
        TaskView
        DashboardView
        UNKNOWN
    End Enum
#End Region

    ''' <summary>
    ''' This is the only shared state. setACTVersion and getACTVersion write it from the host
    ''' control's ProductVersion. GetListOfRefAssemblies and getRefAssemblyFolder only read it.
    ''' While it is empty, those two readers give up and show a message box.
    ''' </summary>
    Private Shared m_sACTVersion As String


    ''' <summary>
    ''' Write a new entry to the event log.
    ''' </summary>
    ''' <param name="appName" type="String">
    ''' <para>sourceName is the application that is writing to the event log</para>
    ''' </param>
    ''' <param name="eltType" type="String">
    ''' <para>eltType is of type System.Diagnostics.EventLogEntryType</para>
    ''' </param>
    ''' <param name="Message" type="String">
    ''' <para>Message is text to be written to the event log.</para>
    ''' </param>
    Public Shared Sub WriteToACTEventLog(ByVal appName As String, _
                            ByVal eltType As EventLogEntryType, _
                            ByVal Message As String)
        ' The application name goes on its own line ahead of the message, so both end up in one
        ' trace entry.
        Dim sLine As String = appName & vbNewLine & Message
        ' Any exception from tracing is caught and dropped, so a logging failure never reaches the
        ' caller.
        Try
            Select Case eltType
                Case EventLogEntryType.Information
                    ' The category argument is the same for every level. Only the TraceLevel
                    ' changes with the entry type.
                    Act.Shared.Diagnostics.Trace.WriteLine(sLine, CType(2, TraceCategory), TraceLevel.Info)
                Case EventLogEntryType.Error
                    Act.Shared.Diagnostics.Trace.WriteLine(sLine, CType(2, TraceCategory), TraceLevel.[Error])
                Case EventLogEntryType.Warning
                    Act.Shared.Diagnostics.Trace.WriteLine(sLine, CType(2, TraceCategory), TraceLevel.Warning)
                ' Entry types other than Information, Error and Warning, such as the audit types,
                ' are written at Verbose level.
                Case Else
                    Act.Shared.Diagnostics.Trace.WriteLine(sLine, CType(2, TraceCategory), TraceLevel.Verbose)
            End Select
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Liefert die aktuelle Ansicht von ACT! als ActView zurück
    ''' </summary>
    ''' <param name="oActApp">ActApplication-Instanz</param>
    ''' <returns>ActView</returns>
    ''' <remarks></remarks>
    Public Shared Function getCurrentActView(ByVal oActApp As ActApplication) As ActView
        ' On an exception, such as oActApp being Nothing, the error is shown in a box and UNKNOWN
        ' is returned instead of throwing.
        Try
            If oActApp.CurrentView Is Nothing Then
                Return ActView.UNKNOWN
            Else
                ' Matching uses the view object's short runtime type name against the enum member
                ' names. For example, a view object of type ContactListView yields
                ' "ContactListView", which maps to ActView.ContactListView. This Select must stay
                ' in step with the one in getActView.
                Select Case TypeName(oActApp.CurrentView)
                    Case ActView.ContactDetailView.ToString
                        Return ActView.ContactDetailView
                    Case ActView.ContactListView.ToString
                        Return ActView.ContactListView
                    Case ActView.GroupDetailView.ToString
                        Return ActView.GroupDetailView
                    Case ActView.GroupListView.ToString
                        Return ActView.GroupListView
                    Case ActView.CompanyDetailView.ToString
                        Return ActView.CompanyDetailView
                    Case ActView.CompanyListView.ToString
                        Return ActView.CompanyListView
                    Case ActView.OpportunityDetailView.ToString
                        Return ActView.OpportunityDetailView
                    Case ActView.OpportunityListView.ToString
                        Return ActView.OpportunityListView
                    Case ActView.CalendarView.ToString
                        Return ActView.CalendarView
                    Case ActView.TaskView.ToString
                        Return ActView.TaskView
                    Case ActView.DashboardView.ToString
                        Return ActView.DashboardView
                    ' Any view type without a same-named enum member falls through to UNKNOWN.
                    Case Else
                        Return ActView.UNKNOWN
                End Select
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return ActView.UNKNOWN
        End Try
    End Function


    ''' <summary>
    ''' Liest die ActView aus einer IView-Instanz aus. Ohne Übergabe eines 
    ''' ActApplication-Objektes.
    ''' </summary>
    ''' <param name="View">Object aus Typ IView</param>
    ''' <returns>ActView</returns>
    ''' <remarks></remarks>
    Public Shared Function getActView(ByVal View As IView) As ActView
        ' This does the same mapping as getCurrentActView but starts from a view object the caller
        ' already holds, for example one delivered by a view-changed event.
        Try
            If View Is Nothing Then
                Return ActView.UNKNOWN
            Else
                ' The type name is compared as text. A subclass of a host view with a different
                ' class name would map to UNKNOWN.
                Select Case TypeName(View)
                    Case ActView.ContactDetailView.ToString
                        Return ActView.ContactDetailView
                    Case ActView.ContactListView.ToString
                        Return ActView.ContactListView
                    Case ActView.GroupDetailView.ToString
                        Return ActView.GroupDetailView
                    Case ActView.GroupListView.ToString
                        Return ActView.GroupListView
                    Case ActView.CompanyDetailView.ToString
                        Return ActView.CompanyDetailView
                    Case ActView.CompanyListView.ToString
                        Return ActView.CompanyListView
                    Case ActView.OpportunityDetailView.ToString
                        Return ActView.OpportunityDetailView
                    Case ActView.OpportunityListView.ToString
                        Return ActView.OpportunityListView
                    Case ActView.CalendarView.ToString
                        Return ActView.CalendarView
                    Case ActView.TaskView.ToString
                        Return ActView.TaskView
                    Case ActView.DashboardView.ToString
                        Return ActView.DashboardView
                    Case Else
                        Return ActView.UNKNOWN
                End Select
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return ActView.UNKNOWN
        End Try
    End Function

    ''' <summary>
    ''' Liefer die aktuelle aktive ACT!-Region (Contact, Group, Company und Opportunitiy)
    ''' als ActRegion zurück
    ''' </summary>
    ''' <param name="oActApp">ActApplication-Instanz</param>
    ''' <returns>ActRegion</returns>
    ''' <remarks></remarks>
    Public Shared Function getCurrentActRegion(ByVal oActApp As ActApplication) As ActRegion

        ' The name is searched for fixed fragments in this order, case-sensitively, and the first
        ' fragment found wins. "ContactDetailView" gives Contact, and "CompanyListView" gives
        ' Company through "Compan". A name such as a calendar view that contains none of the
        ' fragments gives UNKNOWN. A name containing both "Contact" and "Group" would report
        ' Contact.
        Try
            If String.IsNullOrEmpty(oActApp.CurrentViewName) Then
                Return ActRegion.UNKNOWN
            ElseIf oActApp.CurrentViewName.IndexOf("Contact") >= 0 Then
                Return ActRegion.Contact
            ElseIf oActApp.CurrentViewName.IndexOf("Group") >= 0 Then
                Return ActRegion.Group
            ElseIf oActApp.CurrentViewName.IndexOf("Compan") >= 0 Then
                Return ActRegion.Company
            ElseIf oActApp.CurrentViewName.IndexOf("Opportunit") >= 0 Then
                Return ActRegion.Opportunity
            Else
                Return ActRegion.UNKNOWN
            End If
        Catch ex As Exception
            ' A Nothing application object throws here; the error is shown and the region falls
            ' back to UNKNOWN.
            MSGlobal.ErrorMsgBox(ex)
            Return ActRegion.UNKNOWN
        End Try
    End Function

    ''' <summary>
    ''' Ermittelt den Namen einer ACT!-Haupt-Region (Contact, Group, Company und Opportunitiy)
    ''' </summary>
    ''' <param name="oActRegion">ActRegion</param>
    ''' <param name="bPlural">Boolean</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function getRegionName(ByVal oActRegion As ActGlobal.ActRegion, _
                                         ByVal bPlural As Boolean) As String
        ' bPlural chooses between the singular and plural resource string of the region. Product
        ' and UNKNOWN have no entries here.
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    If Not bPlural Then
                        Return ResSybeVel.Contact
                    Else
                        Return ResSybeVel.Contacts
                    End If

                Case ActRegion.Group
                    If Not bPlural Then
                        Return ResSybeVel.Group
                    Else
                        Return ResSybeVel.Groups
                    End If

                Case ActRegion.Company
                    If Not bPlural Then
                        Return ResSybeVel.Company
                    Else
                        Return ResSybeVel.Companies
                    End If

                Case ActRegion.Opportunity
                    If Not bPlural Then
                        Return ResSybeVel.Opportunity
                    Else
                        Return ResSybeVel.Opportunities
                    End If

                Case Else
                    ' An unmapped region returns a fixed German text wrapped in literal quote
                    ' characters, not an empty string. Callers can tell it apart from the
                    ' String.Empty returned after an exception.
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Ermittelt den Namen des Feldes einer ACT!-Haupt-Region (Contact, Group, Company und Opportunitiy)
    ''' </summary>
    ''' <param name="oActRegion">ActRegion</param>
    ''' <param name="bPlural">Boolean</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function getRegionFieldName(ByVal oActRegion As ActGlobal.ActRegion, _
                                         ByVal bPlural As Boolean) As String
        ' This follows the same singular/plural pattern as getRegionName but reads the field-name
        ' resources.
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    If Not bPlural Then
                        Return ResSybeVel.ContactField
                    Else
                        Return ResSybeVel.ContactFields
                    End If

                Case ActRegion.Group
                    If Not bPlural Then
                        Return ResSybeVel.GroupField
                    Else
                        Return ResSybeVel.GroupFields
                    End If

                Case ActRegion.Company
                    If Not bPlural Then
                        Return ResSybeVel.CompanyField
                    Else
                        Return ResSybeVel.CompanyFields
                    End If

                Case ActRegion.Opportunity
                    If Not bPlural Then
                        Return ResSybeVel.OpportunityField
                    Else
                        Return ResSybeVel.OpportunityFields
                    End If

                Case Else
                    ' Product and UNKNOWN fall through to the quoted fixed text.
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Ermittelt den Listennamen einer ACT!-Haupt-Region 
    ''' (Contact, Group, Company und Opportunitiy)
    ''' </summary>
    ''' <param name="oActRegion">ActRegion</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function getRegionListName(ByVal oActRegion As ActGlobal.ActRegion) As String
        ' Only the four main regions have list-name resources. Any other value returns the quoted
        ' fixed text.
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    Return ResSybeVel.ContactList

                Case ActRegion.Group
                    Return ResSybeVel.GroupList

                Case ActRegion.Company
                    Return ResSybeVel.CompanyList

                Case ActRegion.Opportunity
                    Return ResSybeVel.OpportunityList

                Case Else
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Ermittelt den Ansichtsnamen einer ACT!-Haupt-Region 
    ''' (Contact, Group, Company und Opportunitiy)
    ''' </summary>
    ''' <param name="oActRegion">ActRegion</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function getRegionViewName(ByVal oActRegion As ActGlobal.ActRegion) As String
        ' This resolves the view-name resource for a region and follows the same fallbacks as
        ' getRegionListName.
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    Return ResSybeVel.ContactView

                Case ActRegion.Group
                    Return ResSybeVel.GroupView

                Case ActRegion.Company
                    Return ResSybeVel.CompanyView

                Case ActRegion.Opportunity
                    Return ResSybeVel.OpportunityView

                Case Else
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' setzte die aktuell installierte ACT-Version in globaler Variable m_sACTVersion. 
    ''' </summary>
    ''' <param name="oActApp">ActApplication</param>
    ''' <remarks></remarks>
    Public Shared Sub setACTVersion(ByVal oActApp As ActApplication)
        ' With Nothing the stored version is cleared. Later calls to GetListOfRefAssemblies or
        ' getRefAssemblyFolder will then show the missing-version message.
        Try
            If oActApp IsNot Nothing Then
                ' The application object is cast to a WinForms Control to read ProductVersion. If
                ' it is not a Control, the cast throws, the error is shown, and the previous
                ' stored value is kept.
                m_sACTVersion = CType(oActApp, Control).ProductVersion
            Else
                m_sACTVersion = String.Empty
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Liefert die Version der aktuell installierten ACT!-Version.
    ''' Wenn m_sACTVersion noch nicht gesetzt ist, wird sie zunächst ausgelesen.
    ''' </summary>
    ''' <param name="oActApp">ActApplication</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function getACTVersion(ByVal oActApp As ActApplication) As String
        ' Despite its name, this reads ProductVersion again on every call rather than reusing a
        ' stored value. It also overwrites the shared field, so it can replace setACTVersion as
        ' the initializing call.
        Try
            If oActApp IsNot Nothing Then
                m_sACTVersion = CType(oActApp, Control).ProductVersion
                ' ProductVersion is read a second time for the return value instead of returning
                ' the field just set.
                Return CType(oActApp, Control).ProductVersion
            Else
                m_sACTVersion = String.Empty
                Return String.Empty
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Gibt den String einer Liste von Assembly-Namen zurück. Dabei wird sichergestellt,
    ''' dass z.B. unter ACT 2011 absolute Pfade angegeben werden
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetListOfRefAssemblies(ByVal sAssemblyList As String) As String
        ' When no rewrite happens, the input string is returned exactly as passed, separators
        ' included.
        Dim sResult As String = sAssemblyList

        ' This needs the version stored by setACTVersion or getACTVersion. Without it the list is
        ' returned untouched after a message box.
        If String.IsNullOrEmpty(m_sACTVersion) Then
            MsgBox("Missing Act! version.")
            Return sAssemblyList
        End If

        Dim sbAssemblyList As StringBuilder
        Dim sAssemblyName As String()
        Dim i As Integer
        If ActGlobal.compareVersion("21.1", m_sACTVersion) <> -1 Then
            sbAssemblyList = New StringBuilder
            ' Both commas and semicolons separate names, and empty entries are dropped. Entries
            ' are not trimmed, so "a, b" yields "a" and " b" with its leading space. The rebuilt
            ' list always uses ";" as separator, so "a,b" becomes "a;b" even when neither name is
            ' found on disk.
            sAssemblyName = sResult.Split(",;".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            For i = 0 To sAssemblyName.Length - 1
                If sbAssemblyList.Length > 0 Then
                    sbAssemblyList.Append(";")
                End If
                ' Each name becomes an absolute path only when the matching file exists in the
                ' reference-assembly folder; otherwise the bare name is kept.
                sbAssemblyList.Append(getAssemblyReference(sAssemblyName(i)))
            Next
            sResult = sbAssemblyList.ToString
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Turns one assembly name into a full file path inside the folder from getRefAssemblyFolder,
    ''' or returns the name unchanged.
    ''' </summary>
    Private Shared Function getAssemblyReference(ByVal AssemblyName As String) As String
        If String.IsNullOrEmpty(AssemblyName) Then
            Return AssemblyName
        End If
        ' getRefAssemblyFolder returns String.Empty when the version is missing or older, or when
        ' the folder does not exist. Directory.Exists is false for an empty path, so the name
        ' comes back unchanged.
        Dim sFolder As String = ActGlobal.getRefAssemblyFolder
        If Not IO.Directory.Exists(sFolder) Then
            Return AssemblyName
        End If

        Dim sFile As String
        ' The extension test is case-insensitive because of ToLower. "Foo.DLL" is combined as is,
        ' while "Foo" gets ".dll" appended before the existence check.
        If AssemblyName.ToLower.EndsWith(".dll") Then
            sFile = IO.Path.Combine(sFolder, AssemblyName)
        Else
            sFile = IO.Path.Combine(sFolder, AssemblyName & ".dll")
        End If
        If IO.File.Exists(sFile) Then
            Return sFile
        End If

        Return AssemblyName
    End Function


    ''' <summary>
    ''' Gibt den Pfad zum Ordner mit den Referenz-Assemblies zurück.
    ''' </summary>
    ''' <returns>String - Pfad zum Ordner mit den Referenz-Assemblies</returns>
    ''' <remarks></remarks>
    Public Shared Function getRefAssemblyFolder() As String
        Dim sFolder As String
        ' This shares the same precondition as GetListOfRefAssemblies: the stored version must
        ' already be set.
        If String.IsNullOrEmpty(m_sACTVersion) Then
            MsgBox("Missing Act! version.")
            Return String.Empty
        End If

        ' Versions older than "21.1" get no folder at all, so all names stay as given.
        If ActGlobal.compareVersion("21.1", m_sACTVersion) = -1 Then
            Return String.Empty
        End If

        ' Resolves to <CommonApplicationData>\DalraRel\SybeVel\Assembly. The path is
        ' returned only when that directory exists.
        sFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), _
                                  "DalraRel")
        sFolder = IO.Path.Combine(sFolder, "SybeVel")
        sFolder = IO.Path.Combine(sFolder, "Assembly")
        ' Even for a new enough version, a missing directory gives String.Empty rather than a path
        ' that does not exist.
        If IO.Directory.Exists(sFolder) Then
            Return sFolder
        End If

        Return String.Empty
    End Function


    ''' <summary>
    ''' Vergleicht zwei Versions-Strings im Format "15.0" (ohne Revision)
    ''' </summary>
    ''' <param name="sVersion1"></param>
    ''' <param name="sVersion2"></param>
    ''' <returns>Integer</returns>
    ''' <remarks>-1: wenn Version2 älter ist als Version1
    ''' 0 : wenn beide Versionen identisch sind
    ''' +1: wenn Version2 neuer ist als Version1</remarks>
    Public Shared Function compareVersion(ByVal sVersion1 As String, ByVal sVersion2 As String) As Integer
        ' Both strings are split on "." and compared part by part over the shorter length. The
        ' first differing numeric part decides the result: "15.0" against "16.2" gives 1. If all
        ' shared parts are equal, the string with more parts counts as newer: "21.1" against
        ' "21.1.0" gives 1. A non-numeric part in either string returns -127 at once. A Nothing
        ' argument throws and, after the error box, returns 0.
        Try
            Dim sNr1() As String = sVersion1.Split(".")
            Dim sNr2() As String = sVersion2.Split(".")
            Dim i, j, k As Integer

            ' k is the last index present in both arrays, so the loop never reads past the shorter
            ' version.
            If sNr1.GetLength(0) < sNr2.GetLength(0) Then
                k = sNr1.GetLength(0) - 1
            Else
                k = sNr2.GetLength(0) - 1
            End If
            For i = 0 To k
                ' Both parts are always evaluated, because And is not short-circuiting. Either one
                ' failing IsNumeric ends the comparison with -127.
                If IsNumeric(sNr1(i)) And IsNumeric(sNr2(i)) Then
                    j = CInt(sNr2(i)) - CInt(sNr1(i))
                    If j < 0 Then
                        Return -1
                    ElseIf j > 0 Then
                        Return 1
                    End If
                Else
                    Return -127
                End If
            Next
            ' This is reached only when all shared parts are equal, so only the difference in part
            ' count remains to decide.
            j = sNr2.GetLength(0) - sNr1.GetLength(0)
            If j < 0 Then
                Return -1
            ElseIf j > 0 Then
                Return 1
            ElseIf j = 0 Then
                Return 0
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Gibt das Ansichtssteuerelement für den aktuellen Ausschnitt zurück
    ''' </summary>
    ''' <param name="oActApp">aktuelle ActApplication-Instanz</param>
    ''' <returns>CType(oActApp.CurrentView,Control)</returns>
    ''' <remarks></remarks>
    Public Shared Function getCurrentViewControl(ByVal oActApp As ActApplication) As Control
        ' TryCast yields Nothing when the current view is not a Control. A Nothing application
        ' throws; the error is shown and Nothing is returned.
        Try
            Dim ctrlActView As Control
            ctrlActView = TryCast(oActApp.CurrentView, Control)
            Return ctrlActView
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Gibt das Tabsteuerelement (TabControl) der jeweils glob
    ''' </summary>
    ''' <param name="Control"></param>
    ''' <returns>Control</returns>
    ''' <remarks></remarks>
    Public Shared Function getTabControl(ByRef Control As Control) As TabControl
        ' The search covers the children of the passed control and three further levels below
        ' them. Each control is tested before its own children, and the first match is returned.
        ' The passed control itself is not tested, and matches nested deeper than four levels are
        ' not found.
        Dim ctrl, ctrl1, ctrl2, ctrl3 As Control
        Dim tabctr As TabControl
        Try
            For Each ctrl In Control.Controls
                ' The match is on the full type name and also requires the control to cast to
                ' TabControl. A control with that name that does not derive from TabControl is
                ' skipped, and its children are still searched.
                If ctrl.GetType.FullName = "Act.UI.TabPage.ActTabControl" Then
                    tabctr = TryCast(ctrl, TabControl)
                    If tabctr IsNot Nothing Then
                        getTabControl = tabctr
                        Exit Function
                    End If
                End If

                For Each ctrl1 In ctrl.Controls
                    If ctrl1.GetType.FullName = "Act.UI.TabPage.ActTabControl" Then
                        tabctr = TryCast(ctrl1, TabControl)
                        If tabctr IsNot Nothing Then
                            getTabControl = tabctr
                            Exit Function
                        End If
                    End If

                    For Each ctrl2 In ctrl1.Controls
                        If ctrl2.GetType.FullName = "Act.UI.TabPage.ActTabControl" Then
                            tabctr = TryCast(ctrl2, TabControl)
                            If tabctr IsNot Nothing Then
                                getTabControl = tabctr
                                Exit Function
                            End If
                        End If

                        For Each ctrl3 In ctrl2.Controls
                            If ctrl3.GetType.FullName = "Act.UI.TabPage.ActTabControl" Then
                                tabctr = TryCast(ctrl3, TabControl)
                                If tabctr IsNot Nothing Then
                                    getTabControl = tabctr
                                    Exit Function
                                End If
                            End If
                        Next
                    Next
                Next
            Next
        Catch ex As Exception
            ' If nothing matches, or after an exception and its error box, the function ends
            ' without assigning a result and so returns Nothing.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Function


    ''' <summary>
    ''' Gibt das ContextMenu zurück, das von ActGlobal.Region aktuell verwendet wird.
    ''' Fall verschiedene ContextMenus für eine Region möglich sein sollten, nimmt ActGlobal
    ''' immer das erste ContextMenu zurück, das es findet. Normaler Weise is aber nur ein
    ''' ContextMenu je Region definiert.
    ''' </summary>
    ''' <param name="Control"></param>
    ''' <returns>Control</returns>
    ''' <remarks></remarks>
    Public Shared Function getContextMenuControl(ByRef Control As Control) As Control
        ' Unlike getTabControl, this tests the passed control itself first and then up to four
        ' levels below it.
        Dim ctrl, ctrl1, ctrl2, ctrl3 As Control
        Try
            ' A grid qualifies only if it has a ContextMenu assigned. A grid without one is passed
            ' over, and the search continues into its children.
            If Control.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                If Control.ContextMenu IsNot Nothing Then
                    Return Control
                End If
            End If

            For Each ctrl In Control.Controls
                If ctrl.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                    If ctrl.ContextMenu IsNot Nothing Then
                        Return ctrl
                    End If
                End If
                For Each ctrl1 In ctrl.Controls
                    If ctrl1.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                        If ctrl1.ContextMenu IsNot Nothing Then
                            Return ctrl1
                        End If
                    End If
                    For Each ctrl2 In ctrl1.Controls
                        If ctrl2.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                            If ctrl2.ContextMenu IsNot Nothing Then
                                Return ctrl2
                            End If
                        End If
                        For Each ctrl3 In ctrl2.Controls
                            If ctrl3.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                                If ctrl3.ContextMenu IsNot Nothing Then
                                    Return ctrl3
                                End If
                            End If
                        Next
                    Next
                Next
            Next
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
        ' Reached when no grid with a context menu exists within four levels, or after an
        ' exception.
        Return Nothing
    End Function


    ''' <summary>
    ''' Gibt eine List(Of String) aller DisplayName, die in einer aktuellen Ansicht der 
    ''' aktuellen ActApplication verfügbar sind, für Feldlisten.
    ''' Hinweis: die DisplayNames sind i.d.R identisch mit den ResourceStrings!
    ''' </summary>
    ''' <param name="oActApp">ActApplication</param>
    ''' <param name="oActRegion">ActRegion</param>
    ''' <returns>List(Of string)</returns>
    ''' <remarks></remarks>
    Public Shared Function getFieldArray(ByVal oActApp As ActApplication, ByVal oActRegion As ActRegion) As List(Of String)
        ' There is no error handling here. A Nothing application or a failing descriptor call
        ' propagates to the caller, while a region other than the four main ones returns Nothing
        ' rather than an empty list.
        Dim lsSelectableFields As New List(Of String)
        Dim mfd As MutableEntityFieldDescriptor
        Dim mfdArr As MutableEntityFieldDescriptor()
        Select Case oActRegion
            Case ActRegion.Contact
                ' All four regions use the generic mutable-entity descriptors, unlike
                ' fillFieldComboBox and fillFieldListBoxes, which use region-specific getters for
                ' contacts, groups and companies.
                mfdArr = oActApp.ActFramework.Contacts.GetMutableEntityFieldDescriptors()
            Case ActRegion.Group
                mfdArr = oActApp.ActFramework.Groups.GetMutableEntityFieldDescriptors()
            Case ActRegion.Company
                mfdArr = oActApp.ActFramework.Companies.GetMutableEntityFieldDescriptors()
            Case ActRegion.Opportunity
                mfdArr = oActApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptors()
            Case Else
                Return Nothing
        End Select
        For Each mfd In mfdArr
            ' Only fields whose ACTFieldType is one of the listed numeric values are kept. Any
            ' other type is left out of the list. Because Or does not short-circuit, every
            ' comparison runs for each descriptor.
            If mfd.ACTFieldType = CType(0, FieldDataType) _
                Or mfd.ACTFieldType = CType(7, FieldDataType) _
                Or mfd.ACTFieldType = CType(9, FieldDataType) _
                Or mfd.ACTFieldType = CType(8, FieldDataType) _
                Or mfd.ACTFieldType = CType(10, FieldDataType) _
                Or mfd.ACTFieldType = CType(12, FieldDataType) _
                Or mfd.ACTFieldType = CType(11, FieldDataType) _
                Or mfd.ACTFieldType = CType(13, FieldDataType) _
                Or mfd.ACTFieldType = CType(1, FieldDataType) _
                Or mfd.ACTFieldType = CType(16, FieldDataType) _
                Or mfd.ACTFieldType = CType(2, FieldDataType) _
                Or mfd.ACTFieldType = CType(3, FieldDataType) _
                Or mfd.ACTFieldType = CType(5, FieldDataType) _
                Or mfd.ACTFieldType = CType(17, FieldDataType) _
                Or mfd.ACTFieldType = CType(4, FieldDataType) _
                Or mfd.ACTFieldType = CType(6, FieldDataType) Then
                ' Display names are added in descriptor order, and a name can appear twice if two
                ' descriptors share it.
                lsSelectableFields.Add(mfd.DisplayName)
            End If
        Next
        Return lsSelectableFields
    End Function


    ''' <summary>
    ''' Füllt eine ComboBox mit Feldnamen einer Subregion des ACT-Objektmodells  
    ''' </summary>
    ''' <param name="oActApp">aktuelle ActApplication</param>
    ''' <param name="oActRegion">ActRegion Enumeration -> gibt die Daten-Subregion an</param>
    ''' <param name="cbField">MustRefComboBox cbProperty</param>
    ''' <param name="sSelectedField">String sSelectedProperty kann einen Wert enthalten, der in der
    ''' Combobox selektiert wird.</param>
    ''' <remarks>Die Combo-Box exkludiert nur ReadOnly-Felder sowie RTF-Felder.</remarks>
    Public Overloads Shared Sub fillFieldComboBox(ByVal oActApp As ActApplication, ByVal oActRegion As ActRegion, _
                                    ByRef cbField As ComboBox, ByVal sSelectedField As String)
        Dim found As Boolean
        Dim mfd As MutableEntityFieldDescriptor
        Dim mfdArr As MutableEntityFieldDescriptor()
        Dim i As Integer
        Try
            found = False
            ' Opportunity uses the generic descriptor call, while the other three regions use
            ' their region-specific getters.
            Select Case oActRegion
                Case ActRegion.Contact
                    mfdArr = oActApp.ActFramework.Contacts.GetContactFieldDescriptors()
                Case ActRegion.Group
                    mfdArr = oActApp.ActFramework.Groups.GetGroupFieldDescriptors()
                Case ActRegion.Company
                    mfdArr = oActApp.ActFramework.Companies.GetCompanyFieldDescriptors()
                Case ActRegion.Opportunity
                    mfdArr = oActApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptors()
                Case Else
                    ' For an unknown region the combo box is left as it was, since Clear runs only
                    ' after a region has been resolved.
                    MsgBox("Fehler bei fillFieldComboBox(): ActRegion ist unbekannt. Feld-Liste kann nicht gefüllt werden.")
                    Exit Sub
            End Select
            ' Existing items are removed before refilling. The selected index then stands at -1
            ' until a match below sets it.
            cbField.Items.Clear()
            For Each mfd In mfdArr
                ' Only writable descriptors whose PropertyType is System.String are listed. Every
                ' other property type is skipped, whatever its ACT field type.
                If Not mfd.IsReadOnly Then
                    If mfd.PropertyType.ToString = "System.String" Then
                        'ist Textfeld
                        cbField.Items.Add(New ComboItem(mfd.DisplayName, mfd.Name))
                        ' found records whether any listed field has the name sSelectedField. This
                        ' lets the selection pass below be skipped when there is no such field.
                        If mfd.Name = sSelectedField Then
                            found = True
                        End If
                    End If
                End If
            Next

            If found Then
                ' The first item whose Value equals sSelectedField becomes selected. When found is
                ' False, the combo box is left with no selection.
                For i = 0 To cbField.Items.Count - 1
                    If CType(cbField.Items(i), ComboItem).Value = sSelectedField Then
                        cbField.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Füllt zwei ListBoxes mit Feldnamen einer Subregion des ACT-Objektmodells  
    ''' </summary>
    ''' <param name="oActApp">aktuelle ActApplication</param>
    ''' <param name="oActRegion">ActRegion Enumeration -> gibt die Daten-Subregion an</param>
    ''' <param name="listNotSelected">ListBox mit noch nicht ausgewählten Feldern</param>
    ''' <param name="listSelected">ListBox mit bereits ausgewählten Feldern</param>
    ''' <param name="sSelectedFields">String-Array mit bereits ausgewählten Feldnamen </param>
    ''' <remarks>Die Listbox exkludiert nur ReadOnly-Felder sowie RTF-Felder.</remarks>
    Public Overloads Shared Sub fillFieldListBoxes(ByVal oActApp As ActApplication, ByVal oActRegion As ActRegion, _
                                    ByRef listNotSelected As ListBox, ByRef listSelected As ListBox, _
                                    ByVal sSelectedFields() As String)
        Dim found As Boolean
        Dim mfd As MutableEntityFieldDescriptor
        Dim mfdArr As MutableEntityFieldDescriptor()
        Dim i, j As Integer
        Try
            ' Each writable String field ends up in exactly one of the two lists.
            found = False
            Select Case oActRegion
                Case ActRegion.Contact
                    mfdArr = oActApp.ActFramework.Contacts.GetContactFieldDescriptors()
                Case ActRegion.Group
                    mfdArr = oActApp.ActFramework.Groups.GetGroupFieldDescriptors()
                Case ActRegion.Company
                    mfdArr = oActApp.ActFramework.Companies.GetCompanyFieldDescriptors()
                Case ActRegion.Opportunity
                    mfdArr = oActApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptors()
                Case Else
                    MsgBox("Fehler bei fillFieldListBoxes(): ActRegion ist unbekannt. Feld-Liste kann nicht gefüllt werden.")
                    Exit Sub
            End Select
            ' Both lists are cleared only after the region is known, so an unknown region leaves
            ' them untouched.
            listNotSelected.Items.Clear()
            listSelected.Items.Clear()
            For i = 0 To mfdArr.Length - 1
                mfd = mfdArr(i)
                If Not mfd.IsReadOnly Then
                    If mfd.PropertyType.ToString = "System.String" Then
                        'ist Textfeld
                        found = False
                        ' When sSelectedFields is Nothing, every qualifying field goes to
                        ' listNotSelected.
                        If sSelectedFields IsNot Nothing Then
                            For j = 0 To sSelectedFields.Length - 1
                                If mfd.Name = sSelectedFields(j) Then
                                    found = True
                                    ' The selected list follows descriptor order, not the order in
                                    ' sSelectedFields. For example, with descriptors A, B, C and
                                    ' sSelectedFields {"C", "A"}, listSelected holds A then C.
                                    ' Names in sSelectedFields that match no writable String field
                                    ' are dropped.
                                    listSelected.Items.Add(New ComboItem(mfd.DisplayName, mfd.Name))
                                    Exit For
                                End If
                            Next
                        End If
                        If Not found Then
                            listNotSelected.Items.Add(New ComboItem(mfd.DisplayName, mfd.Name))
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Zeigt eine Kontaktliste an
    ''' </summary>
    ''' <param name="actapp"></param>
    ''' <param name="oContactList"></param>
    ''' <remarks></remarks>
    Public Shared Sub showContactList(ByVal actapp As ActApplication, ByVal oContactList As ContactList)
        ' The wait cursor is set on the host window for the duration of the lookup and reset at
        ' the end.
        CType(actapp, Control).Cursor = Cursors.WaitCursor
        ' With exactly one contact, the lookup is run and that contact is opened in detail view.
        ' With zero or several, the list view is shown first and then filled by the lookup.
        If oContactList.Count = 1 Then
            actapp.UILookupManager.LookupContacts(oContactList)
            actapp.UIContactManager.ShowContact(oContactList(0))
        Else
            actapp.UIContactManager.ShowListView()
            actapp.UILookupManager.LookupContacts(oContactList)
        End If
        CType(actapp, Control).Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Zeigt eine Gruppenliste an
    ''' </summary>
    ''' <param name="actapp"></param>
    ''' <param name="oGroupList"></param>
    ''' <remarks></remarks>
    Public Shared Sub showGroupList(ByVal actapp As ActApplication, ByVal oGroupList As GroupList)
        ' This uses the same one-versus-many split as showContactList, applied to groups through
        ' the group UI manager.
        CType(actapp, Control).Cursor = Cursors.WaitCursor
        If oGroupList.Count = 1 Then
            actapp.UILookupManager.LookupGroups(oGroupList)
            actapp.UIGroupManager.ShowGroup(oGroupList(0))
        Else
            actapp.UIGroupManager.ShowListView()
            actapp.UILookupManager.LookupGroups(oGroupList)
        End If
        CType(actapp, Control).Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Unterprogramm zum Aufbau einer verlinkten Firmenliste. (ACT! 11)
    ''' </summary>
    ''' <param name="oCompanyList">Liste von Firmen, die angezeigt werden soll.</param>
    ''' <remarks></remarks>
    Public Shared Sub showCompanyList(ByVal actapp As ActApplication, ByVal oCompanyList As CompanyList)
        CType(actapp, Control).Cursor = Cursors.WaitCursor
        ' For companies, the list is assigned to ApplicationState.CurrentCompanyList directly
        ' instead of going through the lookup manager. In the single case it is assigned before
        ' the detail view opens, and in the other case after the list view is shown.
        If oCompanyList.Count = 1 Then
            actapp.ApplicationState.CurrentCompanyList = oCompanyList
            actapp.UICompanyManager.ShowCompany(oCompanyList.Item(0))
        Else
            actapp.UICompanyManager.ShowListView()
            actapp.ApplicationState.CurrentCompanyList = oCompanyList
        End If
        CType(actapp, Control).Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' zeigt eine Opportunity-Liste an (ACT! 11)
    ''' </summary>
    ''' <param name="oOpportunityList"></param>
    ''' <remarks></remarks>
    Public Shared Sub showOpportunityList(ByVal actapp As ActApplication, ByVal oOpportunityList As OpportunityList)
        CType(actapp, Control).Cursor = Cursors.WaitCursor
        ' For a single opportunity, the list view is opened first only when there is no current
        ' opportunity set yet. The opportunity is then looked up and shown in detail.
        If oOpportunityList.Count = 1 Then
            If actapp.ApplicationState.CurrentOpportunities Is Nothing Then
                actapp.UIOpportunityManager.ShowListView()
            End If
            ' All keys of the list are tagged before the lookup, which then receives this list as
            ' its second argument.
            oOpportunityList.TaggedItems.AddRangeUnique(oOpportunityList.Keys)
            actapp.UILookupManager.LookupOpportunitiesSelected(Nothing, oOpportunityList)
            actapp.UIOpportunityManager.ShowOpportunity(oOpportunityList.Item(0))
        Else
            ' With zero or several opportunities, the list view always opens first, followed by
            ' the same tagging and lookup as the single case.
            actapp.UIOpportunityManager.ShowListView()
            oOpportunityList.TaggedItems.AddRangeUnique(oOpportunityList.Keys)
            actapp.UILookupManager.LookupOpportunitiesSelected(Nothing, oOpportunityList)
        End If
        CType(actapp, Control).Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Gibt ein Dictionary mit den Namen der Menüs zurück
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getMenuDictionary() As System.Collections.Generic.Dictionary(Of String, String)
        Try
            ' Keys are the host's menu identifiers and values are localized captions. Every key is
            ' distinct, so none of the Add calls meets a duplicate key.
            Dim menuDic As New System.Collections.Generic.Dictionary(Of String, String)

            menuDic.Add("act-ui://com.act/application/menu/file", ResSybeVel.mnuFile)
            menuDic.Add("act-ui://com.act/application/menu/edit", ResSybeVel.mnuEdit)
            menuDic.Add("act-ui://com.act/application/menu/view", ResSybeVel.mnuView)
            menuDic.Add("act-ui://com.act/application/menu/lookup", ResSybeVel.mnuLookupContact)
            menuDic.Add("act-ui://com.act/application/menu/grouplookup", ResSybeVel.mnuLookupGroup)
            menuDic.Add("act-ui://com.act/application/menu/companylookup", ResSybeVel.mnuLookupCompany)
            menuDic.Add("act-ui://com.act/application/menu/opportunitylookup", ResSybeVel.mnuLookupOpportunity)
            menuDic.Add("act-ui://com.act/application/menu/contact", ResSybeVel.mnuContact)
            menuDic.Add("act-ui://com.act/application/menu/group", ResSybeVel.mnuGroup)
            ' The company and opportunity menus sit under the group and contact menu paths, not at
            ' the top level like the others.
            menuDic.Add("act-ui://com.act/application/menu/group/company", ResSybeVel.mnuCompany)
            menuDic.Add("act-ui://com.act/application/menu/contact/opportunity", ResSybeVel.mnuOpportunity)
            menuDic.Add("act-ui://com.act/application/menu/schedule", ResSybeVel.mnuSchedule)
            menuDic.Add("act-ui://com.act/application/menu/write", ResSybeVel.mnuWrite)
            menuDic.Add("act-ui://com.act/application/menu/report", ResSybeVel.mnuReport)
            menuDic.Add("act-ui://com.act/application/menu/tools", ResSybeVel.mnuTools)
            menuDic.Add("act-ui://com.act/application/menu/window", ResSybeVel.mnuWindow)
            menuDic.Add("act-ui://com.act/application/menu/help", ResSybeVel.mnuHelp)
            ' "ParentShortcut" is an extra entry with an empty caption, stored alongside the menu
            ' paths.
            menuDic.Add("ParentShortcut", String.Empty)


            Return menuDic

        Catch ex As Exception
            ' If filling fails, the error is shown and callers receive Nothing instead of a
            ' partial dictionary.
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

End Class
