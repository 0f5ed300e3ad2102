Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.Intern.Language", GetType(Language).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to %Datatable%.
        '''</summary>
        Friend Shared ReadOnly Property DatatableToCsv_Datatable_DefaultValue() As String
            Get
                Return ResourceManager.GetString("DatatableToCsv_Datatable_DefaultValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Es wurde kein Trennzeichen angegeben..
        '''</summary>
        Friend Shared ReadOnly Property DatatableToCsv_Msg_NoDelimiter() As String
            Get
                Return ResourceManager.GetString("DatatableToCsv_Msg_NoDelimiter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Es wurde kein Dateiname angegeben..
        '''</summary>
        Friend Shared ReadOnly Property DatatableToCsv_Msg_NoFileName() As String
            Get
                Return ResourceManager.GetString("DatatableToCsv_Msg_NoFileName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Es wurde keine Variable für die Datentabelle angegeben..
        '''</summary>
        Friend Shared ReadOnly Property DatatableToCsv_Msg_NoResultListVariable() As String
            Get
                Return ResourceManager.GetString("DatatableToCsv_Msg_NoResultListVariable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Die Variable '{0}' enthält keine Datentabelle..
        '''</summary>
        Friend Shared ReadOnly Property DatatableToCsv_Msg_NoResultlistInVariable() As String
            Get
                Return ResourceManager.GetString("DatatableToCsv_Msg_NoResultlistInVariable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fingerabdruck.
        '''</summary>
        Friend Shared ReadOnly Property Fingerprint_Title() As String
            Get
                Return ResourceManager.GetString("Fingerprint_Title", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
