' The part of the one AutoData3 that only the v3 piece (AutoData3.ctl.vb, out of the build) held:
' toolbox image, designer fields, fields, enums, constants and the constructor. AutoData3.2.vb (v6) holds the rest.
<ToolboxBitmap(GetType(AutoData3))> Partial Public Class AutoData3

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmdAutoData As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

    Friend WithEvents m_ACTApp As Act.UI.ActApplication
    Friend WithEvents m_ACTFramework As Act.Framework.ActFramework

    ''' <summary>
    ''' Mode 0 centres the popup on the owner. Modes 1 to 8 pick where it sits around the button, as
    ''' computed in positionControl. PositionMode stores these as Integer, and values of 9 or more
    ''' also centre the popup.
    ''' </summary>
    Public Enum enmPositionMode
        CenterParent = 0
        UntenNachRechts = 1
        UntenNachLinks = 2
        LinksNachUnten = 3
        LinksNachOben = 4
        ObenNachLinks = 5
        ObenNachRechts = 6
        RechtssNachOben = 7
        RechtsNachUnten = 8
    End Enum

    Enum enmRegion
        Contact = 0
        Group = 1
        Company = 2
    End Enum

    ''' <summary>
    ''' "=" separates key and value in picklist entries. ";" separates target fields and multiple
    ''' selected values.
    ''' </summary>
    Public Const sSeperator1 As String = "="
    Public Const sSeperator2 As String = ";"
    Public Const sSeperator3 As String = ","

    Friend m_ACTOpt As WrapperACTOpt
    Friend m_Res As clRes

    Private globalizedProps As System.ComponentModel.PropertyDescriptorCollection = Nothing

    Private m_sSource As String
    Private m_sSourceComment As String
    Private m_sTargetFields As String
    Private m_sMsgText As String
    Private m_sPickList As String
    Private m_bMultiple As Boolean
    Private m_bExpandable As Boolean
    Private m_bOverwriteAlways As Boolean
    Private m_bCopyToClipboard As Boolean
    Private m_bShowMsgBox As Boolean
    Private m_PositionMode As Integer
    Private m_AutoDataFormSize As Drawing.Size
    Private m_sTooltip As String
    Private m_bRefreshLoadedViews As Boolean
    Private m_Error As Boolean
    ''' <summary>
    ''' SetError shows its message to the user while this is True.
    ''' </summary>
    Friend m_bShowErrorMessage As Boolean = True

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            m_Res = New clRes("locStrings")
        Catch ex As Exception
            MsgBox("Fehler beim Initialisieren der Resourcen-Datei." & vbCrLf & vbCrLf & ex.Message)
        End Try

        ' Defaults: single choice, editable list, always overwrite, no clipboard, no message, and
        ' a popup below and to the right of the button at 160x270.
        m_bMultiple = False
        m_bExpandable = True
        m_bOverwriteAlways = True
        m_bCopyToClipboard = False
        m_bShowMsgBox = False
        m_PositionMode = enmPositionMode.UntenNachRechts
        m_AutoDataFormSize = New Drawing.Size(160, 270)
        ' SourceComment and MsgText are format strings; {0} is replaced with the source value or
        ' the output.
        If Not m_Res Is Nothing Then
            m_sSourceComment = m_Res.GetText(clRes.enmResText.propSourceCommentStandard, "{0}")
            m_sMsgText = m_Res.GetText(clRes.enmResText.propMsgTextStandard, "{0}")
        End If
        m_bRefreshLoadedViews = False

    End Sub

End Class
