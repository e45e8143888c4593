Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Reflection
Imports DalraRel.SybeVel6.Plugin
Imports System.ComponentModel
Imports System.ComponentModel.Design

Public Class AutoDataDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    Public Overrides ReadOnly Property Verbs() As System.ComponentModel.Design.DesignerVerbCollection
        Get
            If Me._verbs Is Nothing Then
                Me._verbs = New DesignerVerbCollection(New DesignerVerb() {New DesignerVerb(ResAutoData.SaveAutoData, New EventHandler(AddressOf SaveAutoData)), New DesignerVerb(ResAutoData.LoadAutoData, New EventHandler(AddressOf LoadAutoData)), New DesignerVerb(ResAutoData.EditSource, New EventHandler(AddressOf editSource))})
            End If
            Return Me._verbs
        End Get
    End Property

    Protected Sub editSource(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(Me.Component)("Source")
            Dim curSource As String = TryCast(pd.GetValue(Me.Component), String)
            Using selForm As New SourceSelectionForm
            selForm.Value = curSource
            Using frm As New RegionSelectionForm
            Dim layoutType As String
            layoutType = Nothing
            Try
                Dim kont As System.Windows.Forms.Control = Me.Control.Parent
                Do While (Not kont Is Nothing)
                    If kont.GetType.FullName = "Act.UI.Designer.Layout.DesignerForm" Then
                        Dim dkont As Object = kont.GetType().GetField("loader", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(kont)
                        layoutType = TryCast(dkont.GetType().GetField("currentLayoutType", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dkont), String)
                    End If
                    kont = kont.Parent
                Loop
            Catch ex As Exception
            End Try


            If Not layoutType Is Nothing Then
                Select Case layoutType.ToLower
                    Case "contact"
                        selForm.oActRegion = ActGlobal.ActRegion.Contact
                    Case "group"
                        selForm.oActRegion = ActGlobal.ActRegion.Group
                    Case "company"
                        selForm.oActRegion = ActGlobal.ActRegion.Company
                    Case "opportunity"
                        selForm.oActRegion = ActGlobal.ActRegion.Opportunity
                    Case Else
                        layoutType = Nothing
                End Select
            End If
            If layoutType Is Nothing Then


                If frm.ShowDialog() = DialogResult.OK Then
                    If frm.optContact.Checked Then
                        selForm.oActRegion = ActGlobal.ActRegion.Contact
                    ElseIf frm.optGroup.Checked Then
                        selForm.oActRegion = ActGlobal.ActRegion.Group
                    ElseIf frm.optCompany.Checked Then
                        selForm.oActRegion = ActGlobal.ActRegion.Company
                    ElseIf frm.optOpportunity.Checked Then
                        selForm.oActRegion = ActGlobal.ActRegion.Opportunity
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If

            End If


            If selForm.ShowDialog() = DialogResult.OK Then
                Me.RaiseComponentChanging(pd)
                pd.SetValue(Me.Component, selForm.txtCode.Text.Trim(vbCrLf.ToCharArray))

                Me.RaiseComponentChanged(pd, curSource, selForm.txtCode.Text.Trim(vbCrLf.ToCharArray))
            End If
            End Using
            End Using


        Catch ex As Exception
            MsgBox("Fehler in AutoDataDesigner.editSource()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    Protected Sub SaveAutoData(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Using form As New SaveFileDialog
            form.Title = ResAutoData.SaveAutoData
            form.ValidateNames = True
            form.OverwritePrompt = True
            form.Filter = "XML Datei (*.xml)|*.xml|Alle Dateien (*.*)|*.*"
            form.DefaultExt = "xml"
            form.AddExtension = True
            form.CheckPathExists = True


            form.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)


            Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(Me.Component)("Name")
            Dim curName As String = TryCast(pd.GetValue(Me.Component), String)
            form.FileName = curName & ".xml"


            If form.ShowDialog() = DialogResult.OK Then
                Dim pm As New PrefManagerXML
                Dim xiAutoDatas As XmlItem = pm.buildXmlItemAutoData(Me, Nothing)
                pm.writeXML(form.FileName, xiAutoDatas)
            End If
            End Using


        Catch ex As Exception
            MsgBox("Fehler in AutoDataDesigner.SaveAutoData()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    Protected Sub LoadAutoData(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Using form As New OpenFileDialog
            form.Title = ResAutoData.LoadAutoData
            form.ValidateNames = True

            form.CheckFileExists = True

            form.Filter = "XML Datei (*.xml)|*.xml|Alle Dateien (*.*)|*.*"
            form.DefaultExt = "xml"
            form.AddExtension = True
            form.CheckPathExists = True


            form.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)


            If form.ShowDialog() = DialogResult.OK Then
                Dim pm As New PrefManagerXML
                Dim xiAutoDatas As XmlItem = pm.loadXML(form.FileName)
                Dim xiAutoData As XmlItem = pm.getAutoDataItems(xiAutoDatas)
                If xiAutoData.containsChild("AutoDataControl") Then
                    Dim xiControl As XmlItem = xiAutoData.firstChild("AutoDataControl")

                    For Each propDesc As PropertyDescriptor In TypeDescriptor.GetProperties(Me.Component)
                        If xiControl.containsChild(propDesc.Name) Then
                            Dim newVal As Object = propDesc.Converter.ConvertFromString(xiControl.firstChild(propDesc.Name).Value)
                            Dim oldVal As Object = propDesc.GetValue(Me.Component)
                            Me.RaiseComponentChanging(propDesc)
                            propDesc.SetValue(Me.Component, newVal)
                            Me.RaiseComponentChanged(propDesc, oldVal, newVal)
                        End If
                    Next
                End If
            End If
            End Using


        Catch ex As Exception
            MsgBox("Fehler in AutoDataDesigner.LoadAutoData()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private _verbs As DesignerVerbCollection

    ''' <summary>
    ''' AutoData3 hides Dock from the property grid. Mono's ControlDesigner reads Dock to draw the grab
    ''' handles and fails when it is missing, so the rules of an undocked control are given here.
    ''' </summary>
    Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
        Get
            Return System.Windows.Forms.Design.SelectionRules.Visible Or System.Windows.Forms.Design.SelectionRules.Moveable Or System.Windows.Forms.Design.SelectionRules.AllSizeable
        End Get
    End Property

End Class
