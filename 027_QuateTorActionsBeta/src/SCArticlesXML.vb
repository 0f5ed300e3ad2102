' Maps a tag name to a typed article parameter and keeps each parameter's value, so an article's
' m_Parameters can form a tree. CreatefromXML picks one concrete subclass per tag. Each subclass
' parses its own value from text through TrySetValueFromString and returns it boxed from GetValue.
' SCAObjectParameter holds child parameters keyed without regard to case. RefreshVisibility clears
' the hidden flag and message, and on object parameters it walks down to every child.
Imports System.Globalization


Friend Class SCArticles
    ''' <summary>
    ''' Stays Nothing after construction, so the dictionary must be created before any article is
    ''' added.
    ''' </summary>
    Friend m_Articles As Dictionary(Of String, SCArticle)
    Public Sub New()
        MyBase.New()
        m_Articles = Nothing
    End Sub

End Class

Friend Class SCArticle
    Friend m_Name As String
    Friend m_LengthUnits As String
    Friend m_AngleUnits As String
    Friend m_Parameters As SCAObjectParameter

    Public Sub New()
        m_Name = ""
        ' A new article starts with millimetres and degrees as its units, and it has no parameter
        ' tree until m_Parameters is assigned.
        m_LengthUnits = "mm"
        m_AngleUnits = "deg"
        m_Parameters = Nothing
    End Sub

End Class

MustInherit Class SCArticleParameter
    Friend m_Alias As String = ""
    Friend m_Name As String = ""
    Friend m_Description As String = ""
    ''' <summary>
    ''' m_Message and m_exposedcondition start as Nothing rather than empty, and RefreshVisibility
    ''' puts m_Message back to Nothing.
    ''' </summary>
    Friend m_Message As String = Nothing
    Friend m_FreeInput As Boolean = True
    Friend m_exposedcondition As String = Nothing
    Friend m_PossiblesValues As List(Of String) = Nothing
    Friend m_hidden As Boolean = False

    Friend MustOverride ReadOnly Property ParameterType As SCArticleParameterType_e

    Friend MustOverride Function GetValue() As Object

    Friend MustOverride Function TrySetValueFromString(ByVal SValue As String) As Boolean

    Protected Sub New()
    End Sub


    ''' <summary>
    ''' The tag must match exactly and with the same case. An unknown tag such as "Length" or
    ''' "float" hits no branch and the function returns Nothing, so callers must check the result.
    ''' "length" and "angle" both build decimal subclasses that differ only in the type they report.
    ''' </summary>
    Friend Shared Function CreatefromXML(ByVal tagname As String) As SCArticleParameter
        Dim pParameter As SCArticleParameter = Nothing

        Select Case tagname
            Case "string"
                pParameter = New SCAStringParameter
            Case "boolean"
                pParameter = New SCABooleanParameter
            Case "integer"
                pParameter = New SCAIntegerParameter
            Case "decimal"
                pParameter = New SCADecimalParameter
            Case "length"
                pParameter = New SCALengthParameter
            Case "angle"
                pParameter = New SCAAngleParameter
            Case "object"
                pParameter = New SCAObjectParameter
        End Select

        If pParameter Is Nothing Then
            Return Nothing
        Else
            Return pParameter
        End If

    End Function


    ' Vérifie si le paramètre est visible
    ' Fonction officiellement récursive dans les implémentations de SCAObjectParameter
    Friend Overridable Sub RefreshVisibility(ByVal pParentObject As SCAObjectParameter)
        ' The base version makes the parameter visible and drops any message. It does not use
        ' pParentObject.
        m_hidden = False
        m_Message = Nothing
    End Sub

End Class

Class SCAStringParameter
    Inherits SCArticleParameter
    Friend m_Value As String = ""

    Friend Overrides Function GetValue() As Object
        Return m_Value
    End Function

    Friend Overrides ReadOnly Property ParameterType As SCArticleParameterType_e
        Get
            Return SCArticleParameterType_e.StringParameter
        End Get
    End Property

    Friend Overrides Function TrySetValueFromString(SValue As String) As Boolean
        m_Value = SValue
        Return True
    End Function
End Class

Friend Class SCABooleanParameter
    Inherits SCArticleParameter
    Friend m_Value As Boolean = False

    Friend Overrides Function GetValue() As Object
        Return m_Value
    End Function

    Friend Overrides ReadOnly Property ParameterType As SCArticleParameterType_e
        Get
            Return SCArticleParameterType_e.BooleanParameter
        End Get
    End Property

    Friend Overrides Function TrySetValueFromString(SValue As String) As Boolean
        ' Only the exact lowercase "true" gives True. "True", "1" or Nothing all give False, and
        ' the call still reports success.
        m_Value = If(SValue = "true", True, False)
        Return True
    End Function
End Class


Friend Class SCAIntegerParameter
    Inherits SCArticleParameter
    Friend m_Value As Integer = 0

    Friend Overrides Function GetValue() As Object
        Return m_Value
    End Function

    Friend Overrides ReadOnly Property ParameterType As SCArticleParameterType_e
        Get
            Return SCArticleParameterType_e.IntegerParameter
        End Get
    End Property

    Friend Overrides Function TrySetValueFromString(SValue As String) As Boolean
        ' Integer.TryParse uses the current culture. On failure it writes 0 into m_Value and
        ' returns False, so a bad string overwrites the previous value.
        Return Integer.TryParse(SValue, m_Value)
    End Function
End Class


Friend Class SCADecimalParameter
    Inherits SCArticleParameter
    Friend m_Value As Double = 0

    Friend Overrides Function GetValue() As Object
        Return m_Value
    End Function

    Friend Overrides ReadOnly Property ParameterType As SCArticleParameterType_e
        Get
            Return SCArticleParameterType_e.DecimalParameter
        End Get
    End Property

    Friend Overrides Function TrySetValueFromString(SValue As String) As Boolean
        ' The invariant culture with NumberStyles.Float accepts "12.5" or "1e3" with a dot as the
        ' decimal point. "12,5" fails, returns False and leaves m_Value at 0.
        Return Double.TryParse(SValue, NumberStyles.Float, CultureInfo.InvariantCulture, m_Value)
    End Function
End Class


Friend Class SCALengthParameter
    Inherits SCADecimalParameter

    ''' <summary>
    ''' Length and angle parameters reuse the double storage and parsing of the decimal class. Only
    ''' the reported type changes, and the units live on SCArticle.
    ''' </summary>
    Friend Overrides ReadOnly Property ParameterType As SCArticleParameterType_e
        Get
            Return SCArticleParameterType_e.LengthParameter
        End Get
    End Property

End Class

Friend Class SCAAngleParameter
    Inherits SCADecimalParameter

    Friend Overrides ReadOnly Property ParameterType As SCArticleParameterType_e
        Get
            Return SCArticleParameterType_e.AngleParameter
        End Get
    End Property

End Class


Friend Class SCAObjectParameter
    Inherits SCArticleParameter
    ''' <summary>
    ''' Keys compare without case under the invariant culture, so "Width" and "width" name the same
    ''' child, and enumeration follows sorted key order.
    ''' </summary>
    Friend m_Value As New SortedDictionary(Of String, SCArticleParameter)(StringComparer.InvariantCultureIgnoreCase)

    Friend Overrides Function GetValue() As Object
        Return m_Value
    End Function

    Friend Overrides ReadOnly Property ParameterType As SCArticleParameterType_e
        Get
            Return SCArticleParameterType_e.ObjectParameter
        End Get
    End Property

    ''' <summary>
    ''' An object parameter has no text form and always reports failure, so its children must be
    ''' filled through m_Value directly.
    ''' </summary>
    Friend Overrides Function TrySetValueFromString(SValue As String) As Boolean
        ' Rien rempli
        Return False
    End Function

    ' Vérifie si le paramètre est visible
    ' Fonction officiellement récursive dans les implémentations de SCAObjectParameter
    Friend Overrides Sub RefreshVisibility(pParentObject As SCAObjectParameter)
        ' Clears its own flag first, then recurses into each child. The same pParentObject is
        ' passed to every level rather than this object, so all descendants receive the top
        ' caller's parent.
        MyBase.RefreshVisibility(pParentObject)
        For Each p As SCArticleParameter In m_Value.Values
            p.RefreshVisibility(pParentObject)
        Next
    End Sub


End Class
