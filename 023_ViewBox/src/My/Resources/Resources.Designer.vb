Namespace My.Resources

    '''<summary>A strongly-typed resource class for the resources ViewBox.Resources.</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("ViewBox.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property Save_16x() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save_16x", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Open_16x() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Open_16x", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Delete_16x() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete_16x", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
