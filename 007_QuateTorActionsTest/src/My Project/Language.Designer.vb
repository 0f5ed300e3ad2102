Namespace My.Resources

    ''' <summary>Strings of this assembly, read from QuateTor.Actions.Test.Language.</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.Test.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property Global_Msg_AliasSetNameNotFoundForMetaData() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNameNotFoundForMetaData", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_AliasSetNameNotFoundForParentChild() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNameNotFoundForParentChild", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_AliasSetNotFoundForMetaData() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNotFoundForMetaData", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_AliasSetNotFoundForParentChild() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNotFoundForParentChild", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoAliasSets() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoAliasSets", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterForm_cmdOk() As String
            Get
                Return ResourceManager.GetString("ParameterForm_cmdOk", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterForm_lblParameter() As String
            Get
                Return ResourceManager.GetString("ParameterForm_lblParameter", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterForm_lblTrigger() As String
            Get
                Return ResourceManager.GetString("ParameterForm_lblTrigger", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterTree_List() As String
            Get
                Return ResourceManager.GetString("ParameterTree_List", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterTree_Parameter() As String
            Get
                Return ResourceManager.GetString("ParameterTree_Parameter", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterTree_Type() As String
            Get
                Return ResourceManager.GetString("ParameterTree_Type", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterTree_Value() As String
            Get
                Return ResourceManager.GetString("ParameterTree_Value", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterTree_Variable() As String
            Get
                Return ResourceManager.GetString("ParameterTree_Variable", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowDatatableInGrid_Datatable_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ShowDatatableInGrid_Datatable_DefaultValue", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowDatatableInGrid_Datatable_Title() As String
            Get
                Return ResourceManager.GetString("ShowDatatableInGrid_Datatable_Title", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowDatatableInGrid_Title() As String
            Get
                Return ResourceManager.GetString("ShowDatatableInGrid_Title", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowListOfInGrid_List_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ShowListOfInGrid_List_DefaultValue", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowListOfInGrid_Title() As String
            Get
                Return ResourceManager.GetString("ShowListOfInGrid_Title", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowMetaDataParentChildHierarchical_DatatableMetaData_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ShowMetaDataParentChildHierarchical_DatatableMetaData_DefaultValue", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowMetaDataParentChildHierarchical_DatatableParentChild_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ShowMetaDataParentChildHierarchical_DatatableParentChild_DefaultValue", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowMetaDataParentChildHierarchical_Title() As String
            Get
                Return ResourceManager.GetString("ShowMetaDataParentChildHierarchical_Title", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowParameterTree_Parameter_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ShowParameterTree_Parameter_DefaultValue", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowParameterTree_Trigger_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ShowParameterTree_Trigger_DefaultValue", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShowParameterTree_Title() As String
            Get
                Return ResourceManager.GetString("ShowParameterTree_Title", Culture)
            End Get
        End Property

    End Class

End Namespace
