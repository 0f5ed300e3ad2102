Namespace My.Resources

    ''' <summary>The images of this assembly: the checkbox images are blank placeholders.</summary>
    Friend Class Resources

        Friend Shared ReadOnly Property Checkbox_checked As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property

        Friend Shared ReadOnly Property Checkbox_Unchecked As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property

    End Class

End Namespace
