' Stand-in for Word (Microsoft.Office.Interop.Word), which cannot run here: an application with a main
' window (class "OpusApp"), documents kept as plain XML files (text and document variables), Word's
' Save, Save As and Print commands and its Save-As dialog (SaveAsDialog.vb). Printing writes the
' document's text into a folder (WORD_PRINTER_DIR, else <temp>/word-printer): the printer is a device.
Namespace Microsoft.Office.Interop.Word

    Public Class Application
        Public Const CommandSave As Integer = 3
        Public Const CommandPrint As Integer = 4
        Public Const CommandSaveAs As Integer = 748

        Private m_oActiveDocument As Document

        Public Sub New()
            Documents = New Documents(Me)
            Window = New WordWindow(Me)
            CommandBars.Add(New Core.CommandBarButton(CommandSave, "Save", Sub() OnWindow(Sub() ActiveDocument?.Save())))
            CommandBars.Add(New Core.CommandBarButton(CommandPrint, "Print", Sub() OnWindow(Sub() ActiveDocument?.PrintOut())))
            CommandBars.Add(New Core.CommandBarButton(CommandSaveAs, "Save As", Sub() OnWindow(Sub() If ActiveDocument IsNot Nothing Then ShowSaveAsDialog(ActiveDocument))))
        End Sub

        ''' <summary>Raised before a document is saved; an add-in may cancel the save.</summary>
        Public Event DocumentBeforeSave(ByVal Doc As Document, ByRef SaveAsUI As Boolean, ByRef Cancel As Boolean)

        ''' <summary>False when an add-in cancelled the save; an add-in may also ask for the Save-As dialog.</summary>
        Friend Function BeforeSave(ByVal doc As Document, ByRef saveAsUI As Boolean) As Boolean
            Dim bCancel As Boolean = False
            RaiseEvent DocumentBeforeSave(doc, saveAsUI, bCancel)
            Return Not bCancel
        End Function

        Public ReadOnly Property Documents As Documents
        Public ReadOnly Property COMAddIns As New Core.COMAddIns
        Public ReadOnly Property CommandBars As New Core.CommandBars
        Public ReadOnly Property WordBasic As Object = New WordBasic
        Public ReadOnly Property Window As WordWindow
        ''' <summary>Title of the Save-As dialog; a loaded add-in that brings its own dialog sets its title here.</summary>
        Public Property SaveAsDialogCaption As String = "Speichern unter"
        Public Property PrinterFolder As String = If(Environment.GetEnvironmentVariable("WORD_PRINTER_DIR"), IO.Path.Combine(IO.Path.GetTempPath(), "word-printer"))

        ''' <summary>Nothing when no document is open.</summary>
        Public Property ActiveDocument As Document
            Get
                Return m_oActiveDocument
            End Get
            Friend Set(ByVal value As Document)
                m_oActiveDocument = value
                Window.ShowDocument()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Window.Visible
            End Get
            Set(ByVal value As Boolean)
                Window.Visible = value
            End Set
        End Property

        ''' <summary>Shows a ribbon's tabs, groups and buttons in the window.</summary>
        Public Sub ShowRibbon(ByVal ribbon As Tools.Ribbon.RibbonBase)
            Window.AddRibbon(ribbon)
        End Sub

        ''' <summary>Word's Save-As dialog for the document; saves it where the user says.</summary>
        Public Function ShowSaveAsDialog(ByVal doc As Document) As Boolean
            If Not BeforeSave(doc, True) Then Return False
            Return RunSaveAsDialog(doc)
        End Function

        Friend Function RunSaveAsDialog(ByVal doc As Document) As Boolean
            Using oDialog As New SaveAsDialog(Me, doc)
                If oDialog.ShowDialog(Window) <> DialogResult.OK Then Return False
                doc.SaveAs2(oDialog.FileName)
                Return True
            End Using
        End Function

        ' Commands run on the window's thread, as Word runs them.
        Private Sub OnWindow(ByVal command As Action)
            If Window.IsHandleCreated AndAlso Window.InvokeRequired Then
                Window.Invoke(command)
            Else
                command()
            End If
        End Sub
    End Class

    ''' <summary>Word's old macro interface: only the flag the add-in asks for.</summary>
    Public Class WordBasic
        Public ReadOnly Property IsAutosaveEvent As Integer = 0
    End Class

    Public Class Documents
        Implements IEnumerable
        Private ReadOnly m_oApp As Application
        Private ReadOnly m_oItems As New List(Of Document)
        Private m_lNewCount As Integer

        Friend Sub New(ByVal app As Application)
            m_oApp = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_oItems.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As Document
            Return m_oItems(Index - 1)
        End Function

        ''' <summary>A new, never saved document "DocumentN".</summary>
        Public Function Add() As Document
            m_lNewCount += 1
            Return Activate(New Document(m_oApp, "Document" & m_lNewCount))
        End Function

        Public Function Open(ByVal FileName As String) As Document
            Dim oDoc As New Document(m_oApp, IO.Path.GetFileName(FileName))
            oDoc.Load(IO.Path.GetFullPath(FileName))
            Return Activate(oDoc)
        End Function

        Friend Sub Remove(ByVal doc As Document)
            m_oItems.Remove(doc)
            If m_oApp.ActiveDocument Is doc Then m_oApp.ActiveDocument = m_oItems.LastOrDefault()
        End Sub

        Private Function Activate(ByVal doc As Document) As Document
            m_oItems.Add(doc)
            m_oApp.ActiveDocument = doc
            Return doc
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_oItems.GetEnumerator()
        End Function
    End Class

    Public Class Document
        Private ReadOnly m_oApp As Application

        Friend Sub New(ByVal app As Application, ByVal name As String)
            m_oApp = app
            Me.Name = name
            Content = New Range(Me)
        End Sub

        Public Property Name As String
        ''' <summary>The folder; empty while the document was never saved.</summary>
        Public Property Path As String = String.Empty
        Public ReadOnly Property FullName As String
            Get
                Return If(Path = String.Empty, Name, IO.Path.Combine(Path, Name))
            End Get
        End Property
        Public Property Saved As Boolean = True
        ''' <summary>wdFormatXMLDocument (12): the only format the stand-in writes.</summary>
        Public ReadOnly Property SaveFormat As Integer = 12
        ''' <summary>msoEncodingUTF8.</summary>
        Public ReadOnly Property SaveEncoding As Integer = 65001
        Public ReadOnly Property Variables As New Variables
        Public ReadOnly Property Content As Range

        ''' <summary>Saves in place; a never saved document (or one an add-in asks it for) goes through the Save-As dialog.</summary>
        Public Sub Save()
            Dim bSaveAsUI As Boolean = (Path = String.Empty)
            If Not m_oApp.BeforeSave(Me, bSaveAsUI) Then Return
            If bSaveAsUI Then
                m_oApp.RunSaveAsDialog(Me)
            Else
                SaveAs2(FullName)
            End If
        End Sub

        Public Sub SaveAs2(ByVal FileName As String)
            Dim oXml As New XElement("document",
                New XElement("variables", Variables.Cast(Of Variable).Select(Function(v) New XElement("variable", New XAttribute("name", v.Name), New XAttribute("value", v.Value)))),
                New XElement("content", Content.Text))
            oXml.Save(FileName)
            Path = IO.Path.GetDirectoryName(IO.Path.GetFullPath(FileName))
            Name = IO.Path.GetFileName(FileName)
            Saved = True
            m_oApp.Window.ShowDocument()
        End Sub

        Friend Sub Load(ByVal fileName As String)
            Dim oXml As XElement = XElement.Load(fileName)
            For Each oVar As XElement In oXml.Element("variables").Elements("variable")
                Variables.Add(oVar.@name, oVar.@value)
            Next
            Content.Text = oXml.Element("content").Value
            Path = IO.Path.GetDirectoryName(fileName)
            Saved = True
        End Sub

        ''' <summary>Prints to the stand-in printer: the text lands in the printer folder.</summary>
        Public Sub PrintOut()
            IO.Directory.CreateDirectory(m_oApp.PrinterFolder)
            IO.File.WriteAllText(IO.Path.Combine(m_oApp.PrinterFolder, IO.Path.GetFileNameWithoutExtension(Name) & ".txt"), Content.Text)
        End Sub

        Public Sub Close()
            m_oApp.Documents.Remove(Me)
        End Sub

        Friend Sub Changed()
            Saved = False
            If m_oApp.ActiveDocument Is Me Then m_oApp.Window.ShowDocument()
        End Sub
    End Class

    Public Class Range
        Private ReadOnly m_oDoc As Document
        Private m_sText As String = String.Empty

        Friend Sub New(ByVal doc As Document)
            m_oDoc = doc
        End Sub

        Public Property Text As String
            Get
                Return m_sText
            End Get
            Set(ByVal value As String)
                If m_sText = value Then Return
                m_sText = value
                m_oDoc.Changed()
            End Set
        End Property

        Public Sub InsertAfter(ByVal Text As String)
            Me.Text &= Text
        End Sub
    End Class

    Public Class Variable
        Friend Sub New(ByVal name As String, ByVal value As String)
            Me.Name = name
            Me.Value = value
        End Sub
        Public ReadOnly Property Name As String
        Public Property Value As String
    End Class

    Public Class Variables
        Implements IEnumerable
        Private ReadOnly m_oItems As New List(Of Variable)

        Public ReadOnly Property Count As Integer
            Get
                Return m_oItems.Count
            End Get
        End Property

        Public Function Add(ByVal Name As String, Optional ByVal Value As Object = Nothing) As Variable
            Dim oVar As New Variable(Name, CStr(Value))
            m_oItems.Add(oVar)
            Return oVar
        End Function

        Public Function Item(ByVal Index As Object) As Variable
            If TypeOf Index Is String Then Return m_oItems.First(Function(v) String.Compare(v.Name, CStr(Index), True) = 0)
            Return m_oItems(CInt(Index) - 1)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_oItems.GetEnumerator()
        End Function
    End Class

End Namespace
