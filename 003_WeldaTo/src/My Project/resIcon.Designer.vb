' Strongly typed access to the icons of the trigger and database trees (resIcon.resx; blank
' placeholders stand in for the missing images).
Namespace My.Resources

    Friend Module resIcon
        Private ReadOnly _manager As New Global.System.Resources.ResourceManager("WeldaTo.resIcon", GetType(resIcon).Assembly)

        Friend ReadOnly Property UnKnown() As Global.System.Drawing.Bitmap
            Get
                Return CType(_manager.GetObject("UnKnown"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Add() As Global.System.Drawing.Bitmap
            Get
                Return CType(_manager.GetObject("Add"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Workflow() As Global.System.Drawing.Bitmap
            Get
                Return CType(_manager.GetObject("Workflow"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CheckIn() As Global.System.Drawing.Bitmap
            Get
                Return CType(_manager.GetObject("CheckIn"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Card() As Global.System.Drawing.Bitmap
            Get
                Return CType(_manager.GetObject("Card"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Menu() As Global.System.Drawing.Bitmap
            Get
                Return CType(_manager.GetObject("Menu"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Database() As Global.System.Drawing.Bitmap
            Get
                Return CType(_manager.GetObject("Database"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
