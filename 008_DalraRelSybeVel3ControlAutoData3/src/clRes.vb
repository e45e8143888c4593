' Reads localized message texts from a named resource table in this class's namespace. Each
' enmResText member's name is its resource key. GetText looks the text up through XStr and fills
' its placeholders with String.Format. A failed lookup or format shows a message box instead of
' throwing.
Imports System.Resources
Imports System.Reflection

Public Class clRes
    Private m_ResMan As ResourceManager

    Public Sub New(ResName As String)
        'Resourcen einlesen (siehe [MyNameSpace].[locResourceFileName].resx)
        m_ResMan = New ResourceManager(MyBase.ToString.Substring(0, MyBase.ToString.IndexOf(".clRes")) & "." & ResName, Me.GetType().Assembly)
    End Sub

    ''' <summary>
    ''' Member names must exactly match keys in the resource table, because XStr looks them up by
    ''' ToString.
    ''' </summary>
    Public Enum enmResText As Integer
        FehlerDisplayOutput
        FehlerUsePicklist
        FehlerSelectPicklist
        FehlerCalcSource
        FehlerFormularMode
        Registrierungsfehler
        VorgangAbgebrochen
        TargetEinstellen
        QuelleEinstellen
        propSourceCommentStandard
        propMsgTextStandard
        PicklistNichtGefunden
        PicklistFalscherTyp
        PicklistEinstellen
        GroeßeEinstellen
        FeldUeberschreiben
        FeldNichtGefunden
        EintragZuLang
        EintragVorhanden
        EintragEntfernen
        EineOptionAuswählen
        DemoAbbruch
        ACTOptNichtGefunden
        FehlerBeiSetField
        MsgAenderungenVerwerfen
        MsgWriteTestmode
    End Enum

    Private Function XStr(ResText As enmResText) As String
        Dim strText As String = ResText.ToString
        Dim strR As String

        Try
            ' GetObject returns Nothing for a missing key, so ToString throws here and the
            ' "ResourceText(key)" placeholder is used.
            strR = m_ResMan.GetObject(strText).ToString
        Catch ex As Exception
            MsgBox("Fehler bei ResourceText '" & strText & "'." + Environment.NewLine + ex.ToString)
            strR = "ResourceText(" & strText & ")"
        End Try
        Return strR
    End Function

    Public Function GetText(ResText As enmResText, ParamArray arg As String()) As String
        Dim strResult As String
        Dim strTemp As String = XStr(ResText)

        Try
            ' For example, the text "{0} of {1}" with arguments "2" and "5" yields "2 of 5". If
            ' formatting fails, strResult stays Nothing.
            strResult = String.Format(strTemp, arg)
        Catch ex As Exception
            MsgBox("Fehler bei ResourceText '" & ResText.ToString & "'." + Environment.NewLine + Environment.NewLine + ex.ToString)
        End Try

        Return strResult
    End Function
End Class
