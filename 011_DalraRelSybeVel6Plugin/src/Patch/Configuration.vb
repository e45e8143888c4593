' Holds plugin settings as public fields that XmlSerializer writes to and reads from an XML file,
' by default under the user's roaming application data folder. A new instance takes its cultures
' from the user's default locale and from the installed language in the application's
' configuration. Load falls back to such a default instance when the file is missing or cannot be
' read. Option Compare Text makes the = string comparisons in this file case-insensitive.
Option Compare Text
''' <summary>
''' Implements a configuration object which can be stored (serialized) or loaded (deserialized).
''' </summary>
''' <remarks>
''' </remarks>
Namespace Patch
Public Class Configuration

    ''' <summary>
    ''' Public fields are what XmlSerializer persists. Values absent from a file keep these defaults
    ''' because deserialization runs the parameterless constructor first.
    ''' </summary>
    Public CulturePatchIsActive As Boolean = True
    Public ShowCultureInfos As Boolean = False

    Public CurrentCulture As String
    ''' <summary> Returns the current ACT! UI language code</summary>
    Public CurrentUICulture As String

    Public ClickBotIsActive As Boolean = True
    Public ControlPatchIsActive As Boolean = True
    Public AutoDataPatchIsActive As Boolean = True
    Public DBPatchIsActive As Boolean = True


    ''' <summary>
    ''' Also run by XmlSerializer on load, so the detected cultures are replaced only when the file
    ''' holds stored values.
    ''' </summary>
    Public Sub New()
        Me.CurrentCulture = GetSystemCultureName()
        Me.CurrentUICulture = GetACTCultureName()
    End Sub

    Public Shared Function GetPath() As String
        ' Erstellen des vollständigen Pfades zur Konfigurationsdatei
        Return Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\DalraRel\SybeVel\Patch.Configuration.xml"
    End Function


    Private Declare Auto Function GetUserDefaultLCID Lib "kernel32" Alias "GetUserDefaultLCID" () As Integer

    ''' <summary>
    ''' Converts the user's default locale id into a culture name such as de-DE.
    ''' </summary>
    Private Function GetSystemCultureName() As String
        Dim lcid As Integer
        lcid = GetUserDefaultLCID()
        Dim c As System.Globalization.CultureInfo
        c = New System.Globalization.CultureInfo(lcid)
        If c Is Nothing Then Return String.Empty

        Return c.Name
    End Function

    Private Function GetACTCultureName() As String
        ' Reads installedLanguage from the Installation section, which must cast to a Hashtable. A
        ' missing section, a failed cast or a missing key all give an empty string.
        Dim obj As Object = System.Configuration.ConfigurationManager.GetSection("Installation")
        If obj Is Nothing Then Return String.Empty
        Dim hash As Hashtable
        Dim result As String
        Try
            hash = CType(obj, Hashtable)
            result = hash.Item("installedLanguage").ToString
        Catch ex As Exception
            Return String.Empty
        End Try
        Return result
    End Function

    Public Sub FillComboboxWithCultures(oCombobox As ComboBox, SelectCultureName As String)
        Dim lstCultures() As System.Globalization.CultureInfo
        Dim currCulture As System.Globalization.CultureInfo
        Dim i As Integer
        lstCultures = System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.NeutralCultures Or System.Globalization.CultureTypes.SpecificCultures)

        oCombobox.SuspendLayout()
        oCombobox.Items.Clear()
        ' Sorting stays off while adding so items are not re-sorted on each insert. Switching it
        ' on afterwards sorts the whole list once by display text, and only then are indexes
        ' searched.
        oCombobox.Sorted = False
        For i = 0 To lstCultures.Length - 1
            currCulture = lstCultures(i)
            oCombobox.Items.Add(New DalraRel.SybeVel6.Plugin.Patch.ACTUI.CultureItem(currCulture))
        Next
        oCombobox.Sorted = True
        For i = 0 To oCombobox.Items.Count - 1
            ' This name comparison is case-insensitive under Option Compare Text.
            If CType(oCombobox.Items.Item(i), DalraRel.SybeVel6.Plugin.Patch.ACTUI.CultureItem).Culture.Name = SelectCultureName Then
                oCombobox.SelectedIndex = i
                Exit For
            End If
        Next
        oCombobox.ResumeLayout()
        ' If no culture name matched, the first item of the sorted list is selected.
        If oCombobox.SelectedItem Is Nothing Then oCombobox.SelectedIndex = 0
    End Sub

    Public Sub Save(ByVal sPath As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Dim serializer As Xml.Serialization.XmlSerializer
        Dim d As System.IO.DirectoryInfo

        Try
            ' Prüfen ob schon ein Verzeichnis existiert. Wenn nicht, neues Verzeichnis erstellen
            d = System.IO.Directory.GetParent(sPath)
            ' Creates the parent folder when it is missing, so the first save succeeds.
            If d.Exists = False Then d.Create()

            serializer = New Xml.Serialization.XmlSerializer(GetType(Configuration))
            sw = New System.IO.StreamWriter(sPath)
            serializer.Serialize(sw, Me)
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown; Finally still closes the writer.
            MsgBox(String.Format("Fehler beim Speichern der Konfigurationsdatei '{0}'.", sPath) & vbCrLf & ex.ToString, MsgBoxStyle.Information)
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try
    End Sub

    Public Shared Function Load(ByVal sPath As String) As Configuration
        Dim sr As System.IO.StreamReader = Nothing
        Dim serializer As Xml.Serialization.XmlSerializer

        Try
            ' A missing file is not an error, and a new instance with the detected cultures is
            ' returned.
            If System.IO.File.Exists(sPath) = False Then Return New Configuration
            serializer = New Xml.Serialization.XmlSerializer(GetType(Configuration))
            sr = New System.IO.StreamReader(sPath)
            Return CType(serializer.Deserialize(sr), Configuration)
        Catch ex As Exception
            MsgBox(String.Format("Es konnte nicht die Konfiguration '{0}' geladen werden.", sPath) & vbCrLf & ex.Message, MsgBoxStyle.Information)
            ' On a read failure the user is told and a default instance is returned, so callers
            ' never get Nothing.
            Return New Configuration
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try
    End Function

End Class
End Namespace
