Option Strict On
Option Explicit On




'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class VBNetEditorResource
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.NetScript.VBNetEditorResource", GetType(VBNetEditorResource).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
    '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Comment out... ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdCommentOutLines() As String
        Get
            Return ResourceManager.GetString("cmdCommentOutLines", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Copy ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdCopy() As String
        Get
            Return ResourceManager.GetString("cmdCopy", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Cut ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdCut() As String
        Get
            Return ResourceManager.GetString("cmdCut", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Open ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdOpen() As String
        Get
            Return ResourceManager.GetString("cmdOpen", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Paste ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdPaste() As String
        Get
            Return ResourceManager.GetString("cmdPaste", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Redo ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdRedo() As String
        Get
            Return ResourceManager.GetString("cmdRedo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Replace... ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdReplace() As String
        Get
            Return ResourceManager.GetString("cmdReplace", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Run Script ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdRunScript() As String
        Get
            Return ResourceManager.GetString("cmdRunScript", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Save ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdSave() As String
        Get
            Return ResourceManager.GetString("cmdSave", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Search... ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdSearch() As String
        Get
            Return ResourceManager.GetString("cmdSearch", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Show Preferences ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdShowPreferences() As String
        Get
            Return ResourceManager.GetString("cmdShowPreferences", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Uncomment lines ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdUncommentLines() As String
        Get
            Return ResourceManager.GetString("cmdUncommentLines", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Undo ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property cmdUndo() As String
        Get
            Return ResourceManager.GetString("cmdUndo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgCommentOutLines() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgCommentOutLines", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgCopy() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgCopy", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgCut() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgCut", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgErrorList() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgErrorList", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgOpen() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgOpen", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgPaste() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgPaste", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgProtocol() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgProtocol", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgRedo() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgRedo", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgReference() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgReference", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgReplace() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgReplace", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgRunScript() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgRunScript", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgSave() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgSave", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgSearch() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgSearch", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgShowPreferences() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgShowPreferences", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgTable() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgTable", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgUncommentLines() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgUncommentLines", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgUndo() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgUndo", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Comment out lines (Ctrl+K + Ctrl+C)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttCommentOutLines() As String
        Get
            Return ResourceManager.GetString("ttCommentOutLines", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Copy (Ctrl+C)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttCopy() As String
        Get
            Return ResourceManager.GetString("ttCopy", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Cut (Ctrl+X)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttCut() As String
        Get
            Return ResourceManager.GetString("ttCut", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Open (Ctrl+O)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttOpen() As String
        Get
            Return ResourceManager.GetString("ttOpen", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Paste (Ctrl+V)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttPaste() As String
        Get
            Return ResourceManager.GetString("ttPaste", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Redo (Ctrl+Y)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttRedo() As String
        Get
            Return ResourceManager.GetString("ttRedo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Replace (Ctrl+Shift+H)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttReplace() As String
        Get
            Return ResourceManager.GetString("ttReplace", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Run script (F5)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttRunScript() As String
        Get
            Return ResourceManager.GetString("ttRunScript", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Save (Ctrl+S)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttSave() As String
        Get
            Return ResourceManager.GetString("ttSave", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Search (Ctrl+F)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttSearch() As String
        Get
            Return ResourceManager.GetString("ttSearch", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Show preferences (Alt+O)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttShowPreferences() As String
        Get
            Return ResourceManager.GetString("ttShowPreferences", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Uncomment lines (Ctrl+K + Ctrl+U)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttUncommentLines() As String
        Get
            Return ResourceManager.GetString("ttUncommentLines", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die &quot;Undo (Ctrl+Z)&quot; ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ttUndo() As String
        Get
            Return ResourceManager.GetString("ttUndo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Assembly: ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtAssembly() As String
        Get
            Return ResourceManager.GetString("txtAssembly", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Column ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtColumn() As String
        Get
            Return ResourceManager.GetString("txtColumn", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Column: {0} ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtColumnX() As String
        Get
            Return ResourceManager.GetString("txtColumnX", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Custom ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtCustom() As String
        Get
            Return ResourceManager.GetString("txtCustom", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Default ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtDefault() As String
        Get
            Return ResourceManager.GetString("txtDefault", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Description ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtDescription() As String
        Get
            Return ResourceManager.GetString("txtDescription", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Error ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtError() As String
        Get
            Return ResourceManager.GetString("txtError", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die File ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtFile() As String
        Get
            Return ResourceManager.GetString("txtFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die All Files (*.*)|*.* ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtFileTypeAllFiles() As String
        Get
            Return ResourceManager.GetString("txtFileTypeAllFiles", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Code Files (*.vb)|*.vb ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtFileTypeCodeFiles() As String
        Get
            Return ResourceManager.GetString("txtFileTypeCodeFiles", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Actually you have to invoke a method from a class ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtInvokeMethodFromClass() As String
        Get
            Return ResourceManager.GetString("txtInvokeMethodFromClass", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Line ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtLine() As String
        Get
            Return ResourceManager.GetString("txtLine", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Line: {0} ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtLineY() As String
        Get
            Return ResourceManager.GetString("txtLineY", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die After invoking a method with this signature a return value is expected.
    '''</summary>
    Friend Shared ReadOnly Property txtMethodReturnedValue() As String
        Get
            Return ResourceManager.GetString("txtMethodReturnedValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die After invoking a method with this signature a return value is not expected.
    '''</summary>
    Friend Shared ReadOnly Property txtMethodReturnedWithoutValue() As String
        Get
            Return ResourceManager.GetString("txtMethodReturnedWithoutValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Number ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtNumber() As String
        Get
            Return ResourceManager.GetString("txtNumber", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Type ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtType() As String
        Get
            Return ResourceManager.GetString("txtType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Version: ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtVersion() As String
        Get
            Return ResourceManager.GetString("txtVersion", resourceCulture)
        End Get
    End Property
End Class
