' The admin tool's images (My.Resources): the icons are not in the tree; each is a blank 16x16 placeholder.
Namespace My.Resources

    Friend Module Resources

        ''' <summary>
        ''' Each call makes a new bitmap, so no two properties share an instance.
        ''' </summary>
        Private Function Blank() As Global.System.Drawing.Bitmap
            Return New Global.System.Drawing.Bitmap(16, 16)
        End Function

        ''' <summary>
        ''' Property initializers of a module run once, on its first use, so each property returns
        ''' the same bitmap every time.
        ''' </summary>
        Friend ReadOnly Property Checkbox_checked As Global.System.Drawing.Bitmap = Blank()
        Friend ReadOnly Property Checkbox_Unchecked As Global.System.Drawing.Bitmap = Blank()
        Friend ReadOnly Property Delete_16x As Global.System.Drawing.Bitmap = Blank()
        Friend ReadOnly Property New_16x As Global.System.Drawing.Bitmap = Blank()
        Friend ReadOnly Property Save_16x As Global.System.Drawing.Bitmap = Blank()
        Friend ReadOnly Property Start_16x As Global.System.Drawing.Bitmap = Blank()
        Friend ReadOnly Property Stop_16x As Global.System.Drawing.Bitmap = Blank()
        Friend ReadOnly Property services_16x As Global.System.Drawing.Bitmap = Blank()

    End Module

End Namespace
