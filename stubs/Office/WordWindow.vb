' Stand-in for Word's main window (window class "OpusApp"): the ribbons of the loaded add-ins on top,
' the active document's text below.
Namespace Microsoft.Office.Interop.Word

    Public Class WordWindow
        Inherits Form

        Private ReadOnly m_oApp As Application
        Private ReadOnly m_oRibbon As New TabControl With {.Dock = DockStyle.Top, .Height = 110}
        Private ReadOnly m_oText As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical}

        Friend Sub New(ByVal app As Application)
            m_oApp = app
            Name = "OpusApp"
            Size = New Size(760, 480)
            Controls.Add(m_oText)
            Controls.Add(m_oRibbon)
            AddHandler m_oText.TextChanged, Sub() If m_oApp.ActiveDocument IsNot Nothing Then m_oApp.ActiveDocument.Content.Text = m_oText.Text
            ShowDocument()
        End Sub

        ''' <summary>One tab page per ribbon tab, one box per group, one button per ribbon button.</summary>
        Friend Sub AddRibbon(ByVal ribbon As Tools.Ribbon.RibbonBase)
            For Each oTab As Tools.Ribbon.RibbonTab In ribbon.Tabs
                Dim oPage As New TabPage(oTab.Label) With {.Name = oTab.Name}
                Dim oGroups As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
                For Each oGroup As Tools.Ribbon.RibbonGroup In oTab.Groups
                    Dim oBox As New GroupBox With {.Text = oGroup.Label, .Name = oGroup.Name, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
                    Dim oItems As New FlowLayoutPanel With {.Location = New Point(6, 18), .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .WrapContents = False}
                    ' Only buttons are shown, each built once from the ribbon as it stands when
                    ' added. Other item kinds, Enabled, Visible and later label or image changes
                    ' never reach this window, whereas Office shows every control of a group and
                    ' updates it when an add-in changes these properties.
                    For Each oButton As Tools.Ribbon.RibbonButton In oGroup.Items.OfType(Of Tools.Ribbon.RibbonButton)()
                        Dim oRibbonButton As Tools.Ribbon.RibbonButton = oButton
                        Dim oControl As New Button With {.Text = oButton.Label, .Name = oButton.Name, .AutoSize = True,
                            .Image = If(oButton.ShowImage, oButton.Image, Nothing), .TextImageRelation = TextImageRelation.ImageAboveText}
                        AddHandler oControl.Click, Sub() oRibbonButton.PerformClick()
                        oItems.Controls.Add(oControl)
                    Next
                    oBox.Controls.Add(oItems)
                    oGroups.Controls.Add(oBox)
                Next
                oPage.Controls.Add(oGroups)
                m_oRibbon.TabPages.Add(oPage)
            Next
        End Sub

        ''' <summary>Title and text follow the active document.</summary>
        Friend Sub ShowDocument()
            If IsHandleCreated AndAlso InvokeRequired Then
                BeginInvoke(New MethodInvoker(AddressOf ShowDocument))
                Return
            End If
            Dim oDoc As Document = m_oApp.ActiveDocument
            Text = If(oDoc Is Nothing, "Word", oDoc.Name & " - Word")
            m_oText.Enabled = oDoc IsNot Nothing
            Dim sText As String = If(oDoc Is Nothing, String.Empty, oDoc.Content.Text)
            If m_oText.Text <> sText Then m_oText.Text = sText
        End Sub
    End Class

End Namespace
