' My.Resources: the six button images of the ribbon (blank placeholders), as the resource designer writes them.
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SybeVel.Word.AddIn.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property about() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("about", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property disk_blue() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("disk_blue", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property history_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("history_add", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property printer() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("printer", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property save_as() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("save_as", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property text_align_justified() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("text_align_justified", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
