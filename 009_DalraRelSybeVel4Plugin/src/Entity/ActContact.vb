Imports System
Imports Act.Framework
Imports Act.UI
Imports Act.Shared
Imports Act.Shared.Collections

Namespace Entity
	''' <summary>Kapselt einen einzelnen Act!-Kontakte und stellt z.B. Methoden zur Bestimmung der
	''' Firmen- und Gruppenzugehörigkeitene zur Verfügung.</summary>
	Public Class ActContact
		Implements IHasErrorManager

#Region " Class Member Declarations "
		Private WithEvents oActApp As Act.UI.ActApplication
		Private oErrorManager As IErrorManager
		Private oContact As Act.Framework.Contacts.Contact
#End Region

		''' <summary>Ruft die derzeit für Fehlermeldungen verwendete Instanz ab.</summary>
		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return oErrorManager
			End Get
		End Property

		''' <summary>Initialisiert eine neue Instanz der DalraRel.SybeVel4.Plugin.Entity.ActContact-Klasse.</summary>
		Public Sub New(ByRef actApp As Act.UI.ActApplication)
			Try
				Me.oActApp = actApp

				Try
					' The manager is created only when none exists yet, and a failure is
					' swallowed, so ErrorManager can still be Nothing afterwards.
					If Me.oErrorManager Is Nothing Then
						Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
					End If
				Catch ex As Exception
					'Keine Fehlerbehandlung, da Fehler anzeigen von z.B. nicht vorhandenen Write-Rechten
					'und dadurch fehlender Zugriff auf das Programmverzeichnis zu Fehlern und Problemen führt.
				End Try

			Catch ex As Exception
				MsgBox("Fehler in ActContact.New()" & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Sub

		''' <summary>Läd einen ausgewählten Kontakte</summary>
		''' <returns>Das Ergebnis als Standard-Act!-Rückgabecode</returns>
		''' <seelso c="ActApplication.OpenMessageLog"/>
		Public Function loadByContact(ByVal contact As Act.Framework.Contacts.Contact) As Integer
			' Only the reference is stored; no Act! call is made, so nothing is checked here.
			oContact = contact
		End Function

		''' <summary>Ruft eine Liste mit Act!-Gruppenobjekte ab, welche die Gruppen repräsentieren, in
		''' welchen der Kontakte Mitglied ist</summary>
		Public Function getGroups() As Act.Framework.Groups.GroupList
			Try
				Dim oGroupList As Act.Framework.Groups.GroupList

				' Groups come back sorted by the criteria of the group list now shown, so the
				' order follows the user's current view. oContact is set only by loadByContact, so
				' that call must come first.
				oGroupList = oActApp.ActFramework.Groups.GetGroupsByStaticContact( _
				 oContact, oActApp.ApplicationState.CurrentGroupList.SortCriteria)
				Return oGroupList
			Catch ex As Exception
				MsgBox("Fehler in ActContact.getGroups()" & vbNewLine & vbNewLine & ex.ToString)
				' On any failure the caller gets Nothing after the message box, so results must be
				' checked for Nothing.
				Return Nothing
			End Try
		End Function

		''' <summary>Ruft eine Liste mit Act!-Firmenobjekte ab, welche die Firmen repräsentieren, in
		''' welchen der Kontakte Mitglied ist</summary>
		Public Function getCompanies() As Act.Framework.Companies.CompanyList
			Try
				Dim oCompanyList As Act.Framework.Companies.CompanyList

				' Companies are sorted like the current company list, and the contact must already
				' be set by loadByContact.
				oCompanyList = oActApp.ActFramework.Companies.GetCompaniesByStaticContact( _
				 oContact, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
				Return oCompanyList
			Catch ex As Exception
				MsgBox("Fehler in ActContact.getCompanies()" & vbNewLine & vbNewLine & ex.ToString)
				Return Nothing
			End Try
		End Function
	End Class
End Namespace
