''' <summary>
''' Shared constants naming a dictionary, its settings and databases keys, and a menu number.
''' </summary>
Module basConst
    'Dictiory Konstante
    Public Const sDICTIONARY = "WeldaTo"
    Public Const sDICTIOARY_KEY_SETTINGS = "WeldaTo_Settings"
    Public Const sDICTIOARY_KEY_DATABASES = "WeldaTo_Databases"
    Public Const lSETTINGS_MENU As Long = 888


End Module
