Imports System.Windows

Namespace CustomMarkupExtentions
''' <summary>
''' Attached settings of the preview (WebView) for how short dates and times are shown: in the font's
''' name, italic or bold. They are kept on the element that sets them.
''' </summary>
Public MustInherit Class DateTimeDisplay
    ''' <summary>
    ''' Each property is a Boolean with default False and the Inherits option, so a value set on a
    ''' container reaches all its descendants unless one of them sets its own.
    ''' </summary>
    Protected Shared Function Register(name As String, owner As Type) As DependencyProperty
        ' Name and owner together identify the property, so each of the three classes can register
        ' ShortDate and ShortTime without a clash.
        Return DependencyProperty.RegisterAttached(name, GetType(Boolean), owner, New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.Inherits))
    End Function
End Class

Public Class FontName
    Inherits DateTimeDisplay
    ''' <summary>
    ''' Registered once when the type is initialised; XAML finds it by the name ShortDate together
    ''' with the Get and Set methods below.
    ''' </summary>
    Public Shared ReadOnly ShortDateProperty As DependencyProperty = Register("ShortDate", GetType(FontName))
    Public Shared ReadOnly ShortTimeProperty As DependencyProperty = Register("ShortTime", GetType(FontName))
    Public Shared Function GetShortDate(d As DependencyObject) As Boolean
        ' CBool unboxes the stored value; when nothing is set on the element or above it, the
        ' default False is returned.
        Return CBool(d.GetValue(ShortDateProperty))
    End Function
    Public Shared Sub SetShortDate(d As DependencyObject, value As Boolean)
        ' A local value overrides any inherited one for this element and everything below it.
        d.SetValue(ShortDateProperty, value)
    End Sub
    Public Shared Function GetShortTime(d As DependencyObject) As Boolean
        Return CBool(d.GetValue(ShortTimeProperty))
    End Function
    Public Shared Sub SetShortTime(d As DependencyObject, value As Boolean)
        d.SetValue(ShortTimeProperty, value)
    End Sub
End Class

Public Class FontItalic
    Inherits DateTimeDisplay
    ''' <summary>
    ''' Owned by FontItalic, so this flag is separate from FontName's and FontBold's ShortDate: one
    ''' element can have FontItalic.ShortDate True and FontBold.ShortDate False.
    ''' </summary>
    Public Shared ReadOnly ShortDateProperty As DependencyProperty = Register("ShortDate", GetType(FontItalic))
    Public Shared ReadOnly ShortTimeProperty As DependencyProperty = Register("ShortTime", GetType(FontItalic))
    Public Shared Function GetShortDate(d As DependencyObject) As Boolean
        Return CBool(d.GetValue(ShortDateProperty))
    End Function
    Public Shared Sub SetShortDate(d As DependencyObject, value As Boolean)
        d.SetValue(ShortDateProperty, value)
    End Sub
    Public Shared Function GetShortTime(d As DependencyObject) As Boolean
        Return CBool(d.GetValue(ShortTimeProperty))
    End Function
    ''' <summary>
    ''' Like the other setters, this stores the flag on the element; elements below it inherit it.
    ''' </summary>
    Public Shared Sub SetShortTime(d As DependencyObject, value As Boolean)
        d.SetValue(ShortTimeProperty, value)
    End Sub
End Class

Public Class FontBold
    Inherits DateTimeDisplay
    ''' <summary>
    ''' Owned by FontBold; the same pattern as the two classes above.
    ''' </summary>
    Public Shared ReadOnly ShortDateProperty As DependencyProperty = Register("ShortDate", GetType(FontBold))
    Public Shared ReadOnly ShortTimeProperty As DependencyProperty = Register("ShortTime", GetType(FontBold))
    Public Shared Function GetShortDate(d As DependencyObject) As Boolean
        Return CBool(d.GetValue(ShortDateProperty))
    End Function
    Public Shared Sub SetShortDate(d As DependencyObject, value As Boolean)
        d.SetValue(ShortDateProperty, value)
    End Sub
    Public Shared Function GetShortTime(d As DependencyObject) As Boolean
        ' Returns the nearest value set on this element or above it, else False.
        Return CBool(d.GetValue(ShortTimeProperty))
    End Function
    Public Shared Sub SetShortTime(d As DependencyObject, value As Boolean)
        d.SetValue(ShortTimeProperty, value)
    End Sub
End Class
End Namespace
