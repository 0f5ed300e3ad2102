' Holds one icon as either a bitmap or an SVG document, never both at once, because each setter
' clears the other field when it is given a non-null value. The Image property is the text the
' property grid shows and edits. Setting it to a file path loads an SVG or a bitmap, and setting
' it empty clears both. Picture renders whichever form is present into a bitmap of the requested
' size through the shared GetPicture overloads, which keep the aspect ratio and center the result.
' The nested editor opens a file dialog for Image and paints a small preview by reading the SvgDoc
' or Icon entry from the grid's context instance.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports Svg

''' <summary>
''' Class to store different format of icon based images
''' </summary>
Public Class Icon
	Implements IViewBox

    ''' <summary>
    ''' Backing fields for the two image forms; after any setter runs, at most one of them is
    ''' non-null.
    ''' </summary>
    Private _icon As Bitmap = Nothing
    Private _svgDoc As SvgDocument = Nothing
    Public Property Guid As String = "" Implements IViewBox.Guid
    Public Property Name As String = "" Implements IViewBox.Name
    Public Property Description As String = "" Implements IViewBox.Description

    ''' <summary>
    ''' Position_01 places this in the first category; CategoryOrderAttribute turns the position
    ''' into leading tabs on the category name.
    ''' </summary>
    <ViewBox.Interfaces.CategoryOrder("Global_Category_Properties", ViewBox.Interfaces.CategoryOrderAttribute.CategoryPosition.Position_01)>
    <DisplayName("Icon_Identification_DisplayName")>
    <DescriptionAttribute("Icon_Identification_Description")>
    <ViewBox.Interfaces.PropertyOrderAttribute(3)>
    Public Property Identification As String = ""

    <ViewBox.Interfaces.CategoryOrder("Global_Category_Appearance", ViewBox.Interfaces.CategoryOrderAttribute.CategoryPosition.Position_02)>
    <DisplayName("Icon_Image_DisplayName")>
    <DescriptionAttribute("Icon_Image_Description")>
    <ViewBox.Interfaces.PropertyOrderAttribute(1)>
    <Editor(GetType(ImageFileSelection), GetType(UITypeEditor))>
    <IgnoreSaveAttribute>
    Public Property Image As String
        Get
            ' SVG is checked first here, in the same order that Picture uses.
            If SvgDoc IsNot Nothing Then
                Return "SVG"
            End If
            If Icon IsNot Nothing Then
                ' A 32 by 16 bitmap reads as "Bitmap (32 x 16)".
                Return String.Format("Bitmap ({0} x {1})", _icon.Width, _icon.Height)
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            ' A null or empty path clears both forms, which removes the image.
            If String.IsNullOrEmpty(value) Then
                SvgDoc = Nothing
                Icon = Nothing
            Else
                ' The file extension alone picks the loader, and the comparison ignores case, so
                ' ".SVG" also matches.
                If System.IO.Path.GetExtension(Value).Equals(".svg", StringComparison.OrdinalIgnoreCase) Then
                    Try
                        SvgDoc = SvgDocument.Open(Of SvgDocument)(Value)
                    Catch ex As Exception
                        ' A failed SVG load only shows the message and leaves the previous image
                        ' unchanged.
                        MsgBox(ex.Message)
                    End Try
                Else
                    ' Any other extension is loaded as an image and cast to Bitmap; errors from
                    ' this branch are not caught here and reach the caller.
                    Icon = CType(System.Drawing.Image.FromFile(value), Bitmap)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Save a Bitmap Image of a Quatetor icon
    ''' </summary>
    <Browsable(False)>
    Public Property Icon As Bitmap
        Get
            Return _icon
        End Get
        Set(value As Bitmap)
            _icon = value
            ' Assigning Nothing leaves the SVG document untouched, so clearing one form does not
            ' clear the other.
            If value IsNot Nothing Then
                _svgDoc = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Save a Vector Image of a Quatetor icon 
    ''' </summary>
    <Browsable(False)>
    Public Property SvgDoc As SvgDocument
        Get
            Return _svgDoc
        End Get
        Set(value As SvgDocument)
            _svgDoc = value
            ' This mirrors the Icon setter: only a non-null document clears the bitmap.
            If value IsNot Nothing Then
                _icon = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets a Bitmap Image in given size of the ViewBox Icon
    ''' </summary>
    Public Function Picture(width As Integer, height As Integer) As Bitmap
        ' Returns Nothing when neither form is set. For a bitmap that already has the requested
        ' size, the stored Icon object itself is returned, not a copy.
        If SvgDoc IsNot Nothing Then
            Return GetPicture(SvgDoc, width, height)
        ElseIf Icon IsNot Nothing Then
            Return GetPicture(Icon, width, height)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Clone an Icon
    ''' </summary>
    Function Clone() As IViewBox Implements IViewBox.Clone
        ' Shallow copy: the clone shares the same Bitmap and SvgDocument objects as the original.
        Return CType(Me.MemberwiseClone(), IViewBox)
    End Function

    ''' <summary>
    ''' Get picture of given svgDocument
    ''' </summary>
    Friend Shared Function GetPicture(svgDoc As SvgDocument, width As Integer, height As Integer) As Bitmap
        ' The canvas always has the requested size and starts transparent; it comes back blank
        ' when the document has an empty or zero width or height.
        Dim newBmp As New Bitmap(width, height)
        newBmp.MakeTransparent()
        If svgDoc.Height.IsEmpty Then Return newBmp
        If svgDoc.Height.Value.Equals(0) Then Return newBmp
        If svgDoc.Width.IsEmpty Then Return newBmp
        If svgDoc.Width.Value.Equals(0) Then Return newBmp
        Dim iconHeight As Integer
        Dim iconWidth As Integer
        Dim scale As Double

        ' Scales from the view box when it is positive, otherwise from the document size, and
        ' takes the smaller ratio to keep the aspect. Example: a 32x32 target with a 64x128 view
        ' box gives scale 0.25 and a 16x32 icon. Assigning the products to Integer rounds them.
        If svgDoc.ViewBox.Width <= 0 Or svgDoc.ViewBox.Height <= 0 Then
            scale = {width / svgDoc.Width.Value, height / svgDoc.Height.Value}.Min
            iconHeight = svgDoc.Height.Value * scale
            iconWidth = svgDoc.Width.Value * scale
        Else
            scale = {width / svgDoc.ViewBox.Width, height / svgDoc.ViewBox.Height}.Min
            iconHeight = svgDoc.ViewBox.Height * scale
            iconWidth = svgDoc.ViewBox.Width * scale
        End If
        Dim icoBmp As Bitmap = Nothing
        Dim invalidArgument As Boolean = False
        Try
            ' Draws at the scaled size; an ArgumentException here switches to the fallback below.
            icoBmp = svgDoc.Draw(iconWidth, iconHeight)
        Catch ex As ArgumentException
            invalidArgument = True
        End Try
        If invalidArgument Then
            Try
                ' The fallback renders at the document's own size, then resizes that bitmap to the
                ' scaled size.
                Using svgBmp As Bitmap = svgDoc.Draw()
                    icoBmp = New Bitmap(svgBmp, iconWidth, iconHeight)
                End Using
                invalidArgument = False
            Catch ex As ArgumentException

            End Try
        End If
        If invalidArgument = False AndAlso Not icoBmp Is Nothing Then
            Using g = Graphics.FromImage(newBmp)
                ' Centers the icon on the canvas. Example: a 16x32 icon on a 32x32 canvas is drawn
                ' at x=8, y=0.
                Dim x As Integer = (width - icoBmp.Width) / 2
                Dim y As Integer = (height - icoBmp.Height) / 2
                g.DrawImage(icoBmp, New Rectangle(x, y, icoBmp.Width, icoBmp.Height))
            End Using
            icoBmp.Dispose()
        Else
            If Not icoBmp Is Nothing Then
                newBmp = New Bitmap(icoBmp)
                icoBmp.Dispose()
            End If
        End If
        Return newBmp
    End Function

    ''' <summary>
    ''' Get picture of given bitmap
    ''' </summary>
    Friend Shared Function GetPicture(bmp As Bitmap, width As Integer, height As Integer) As Bitmap
        ' Only a size mismatch creates a new bitmap. Example: a 64x32 source into 32x32 gives
        ' scale 0.5, drawn as 32x16 at y=8.
        If bmp.Width <> width Or bmp.Height <> height Then
            Dim newBmp As New Bitmap(width, height)
            Dim scale = {width / bmp.Width, height / bmp.Height}.Min
            Using g = Graphics.FromImage(newBmp)
                Dim x As Integer = (width - bmp.Width * scale) / 2
                Dim y As Integer = (height - bmp.Height * scale) / 2
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
                g.DrawImage(bmp, New Rectangle(x, y, bmp.Width * scale, bmp.Height * scale))
            End Using
            Return newBmp
        End If
        ' Same-size input is returned as the object itself.
        Return bmp
    End Function

    ''' <summary>
    ''' Property-grid editor for Image: it picks a file through a dialog and paints a preview beside
    ''' the value.
    ''' </summary>
    Class ImageFileSelection
        Inherits UITypeEditor

        ''' <summary>
        ''' Display a modal File Explorer to select image file name
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        ''' <summary>
        ''' If the dialog is cancelled, the incoming value passes through unchanged; a chosen path
        ''' is returned as the new Image value, and the Image setter loads it.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            Using fileDialog As New OpenFileDialog
                With fileDialog
                    .CheckFileExists = True
                    .Multiselect = False
                    .Filter = My.Resources.Language.Icon_ImageFileSelection_Filter
                    If .ShowDialog = DialogResult.OK Then value = .FileName
                End With
            End Using
            Return MyBase.EditValue(context, provider, value)
        End Function

        Public Overrides Function ToString() As String
            Return MyBase.ToString()
        End Function

        ''' <summary>
        ''' Draw image before the Icon property text
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Draw image as SVG then as Bitmap
        ''' </summary>
        Public Overrides Sub PaintValue(e As PaintValueEventArgs)
            ' The context instance is used late-bound: IndexOf and Item look up the "SvgDoc" and
            ' "Icon" entries by name.
            Dim contextObject = e.Context.Instance
            Dim picture As Bitmap
            Dim rectangle = e.Bounds
            Dim svg = contextObject.Item(contextObject.IndexOf("SvgDoc"))?.value
            ' An SVG entry takes priority over the bitmap, as it does in Picture.
            If svg IsNot Nothing Then
                picture = Global.ViewBox.Icon.GetPicture(TryCast(svg, SvgDocument), rectangle.Width, rectangle.Height)
            Else
                picture = Global.ViewBox.Icon.GetPicture(TryCast(contextObject.Item(contextObject.IndexOf("Icon"))?.value, Bitmap), rectangle.Width, rectangle.Height)
            End If
            If picture IsNot Nothing Then
                e.Graphics.DrawImage(picture, rectangle.X, rectangle.Y)
            End If
        End Sub

    End Class

End Class
