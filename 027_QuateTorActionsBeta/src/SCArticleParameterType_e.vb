''' <summary>Logik - Änderung der Informationsbereitstellung bei Variantenartikel über MDS</summary>
Friend Enum SCArticleParameterType_e
    ''' <summary>
    ''' Implicit values 0 to 6 follow declaration order, so reordering changes them.
    ''' </summary>
    StringParameter
    BooleanParameter
    IntegerParameter
    DecimalParameter
    LengthParameter
    AngleParameter
    ObjectParameter
End Enum
