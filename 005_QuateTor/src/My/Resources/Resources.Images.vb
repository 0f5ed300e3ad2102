Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images of the MDI window's menus and tool bar (044's Resources part holds the others).
    ''' </summary>
    Partial Friend Module Resources

        ''' <summary>
        ''' Each property looks up its bitmap by key in ResourceManager for the current Culture. The
        ''' key string must match the resource name exactly; GetObject gives Nothing for an unknown
        ''' key, and the property then returns Nothing.
        ''' </summary>
        Friend ReadOnly Property New_16x() As System.Drawing.Bitmap
            Get
                ' CType throws InvalidCastException if the stored object under this key is not a
                ' Bitmap.
                Return CType(ResourceManager.GetObject("New_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Font_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Font_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Pause_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Pause_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SingleStep_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SingleStep_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Start_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Start_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>
        ''' The three Start variants (Dateiliste, Manuell, Ordner) are separate resources, each
        ''' looked up by its own key.
        ''' </summary>
        Friend ReadOnly Property StartDateiliste_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StartDateiliste_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StartManuell_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StartManuell_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StartOrdner_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StartOrdner_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Stop_16x() As System.Drawing.Bitmap
            Get
                ' Same pattern as the others: changing an image's resource name means changing the
                ' key string here too.
                Return CType(ResourceManager.GetObject("Stop_16x", Culture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
