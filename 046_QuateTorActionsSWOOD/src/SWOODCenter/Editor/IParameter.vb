Namespace SWOODCenter.Editor
  Public Interface IParameter

    Property Name As String


    ''' <summary>
    ''' Alias is bracketed because it is a Visual Basic keyword.
    ''' </summary>
    Property [Alias] As String

    ''' <summary>
    ''' We support only text values at design time.
    ''' </summary>
    ''' <remarks>Internally we convert this into the type defined by ValueType</remarks>

    Property Value As String

    ''' <summary>
    ''' Day 08.12.2016 Display value is need when the text is taken from the database
    ''' </summary>

    Property DisplayValue As String

    Property MinValue As String

    Property MaxValue As String


    Property ToolTip As String

    Property ValueType As ValueTypeEnum

    ''' <summary>
    ''' Members are bracketed because these names are Visual Basic type keywords.
    ''' </summary>
    Enum ValueTypeEnum

      [String]
      [Double]
      [Integer]
      [Boolean]
      [Decimal]

    End Enum

  End Interface

End Namespace
