Imports System
Imports System.Drawing

Imports Act.Framework
Imports Act.UI

Namespace Entity
	''' <summary>Kapselt eine Act!-Gruppe.</summary>
	Public Class ActGroup
		Implements IHasErrorManager

#Region " Class Member Declarations "
		Private WithEvents oActApp As Act.UI.ActApplication
		Private oErrorManager As IErrorManager
		Private oGroup As Act.Framework.Groups.Group
#End Region

		''' <summary>Ruft eine Group ab</summary>
		''' <seealso cref="loadByGroup"/>
		Public ReadOnly Property [Group]() As Act.Framework.Groups.Group
			Get
				Return Me.oGroup
			End Get
		End Property

		''' <summary>Ruft die derzeit für Fehlermeldungen verwendete Instanz ab.</summary>
		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return oErrorManager
			End Get
		End Property

		''' <summary>Initialisiert eine neue Instanz der DalraRel.SybeVel4.Plugin.Entity.ActGroup-Klasse.</summary>
		Public Sub New(ByRef actApp As Act.UI.ActApplication)
			Try
				' The application is kept for events and later calls; it is not checked for
				' Nothing here.
				Me.oActApp = actApp

				Try
					' The manager is created only when none exists. Errors are swallowed here, so
					' ErrorManager may be Nothing and callers of SetError must allow for that.
					If Me.oErrorManager Is Nothing Then
						Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
					End If
				Catch ex As Exception
					'Keine Fehlerbehandlung, da Fehler anzeigen von z.B. nicht vorhandenen Write-Rechten
					'und dadurch fehlender Zugriff auf das Programmverzeichnis zu Fehlern und Problemen führt.
				End Try

			Catch ex As Exception
				MsgBox("Fehler in ActGroup.New()" & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Sub

		''' <summary>Läd eine ausgewählte Gruppe</summary>
		''' <returns>Das Ergebnis als Standard-Act!-Rückgabecode</returns>
		''' <seelso c="ActApplication.OpenMessageLog"/>
		Public Function loadByGroup(ByVal group As Act.Framework.Groups.Group) As Integer
			' Only the reference is stored, and the Group property returns exactly this object.
			' Until this is called, Group is Nothing.
			oGroup = group
		End Function
	End Class
End Namespace
