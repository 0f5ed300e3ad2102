Namespace My.Resources

    ''' <summary>Strings of this assembly, read from QuateTor.Actions.Office.Language.</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.Office.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property CloseExcelFile_Msg_NoFilename() As String
            Get
                Return ResourceManager.GetString("CloseExcelFile_Msg_NoFilename", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseExcelFile_Msg_SaveWorkbookError() As String
            Get
                Return ResourceManager.GetString("CloseExcelFile_Msg_SaveWorkbookError", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Excel_Msg_NoExcelFileObjectInVariable() As String
            Get
                Return ResourceManager.GetString("Excel_Msg_NoExcelFileObjectInVariable", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Excel_Msg_NoRunningExcelFileObjectInVariable() As String
            Get
                Return ResourceManager.GetString("Excel_Msg_NoRunningExcelFileObjectInVariable", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Excel_Msg_NoVariableForExcelFileObject() As String
            Get
                Return ResourceManager.GetString("Excel_Msg_NoVariableForExcelFileObject", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoRunningWordInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoRunningWordInVariable", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoVariableForWord() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForWord", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoWordInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoWordInVariable", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenExcelFile_Msg_NewWorkbookError() As String
            Get
                Return ResourceManager.GetString("OpenExcelFile_Msg_NewWorkbookError", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenExcelFile_Msg_OpenWorkbookError() As String
            Get
                Return ResourceManager.GetString("OpenExcelFile_Msg_OpenWorkbookError", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriteExcelCell_Msg_GetCellError() As String
            Get
                Return ResourceManager.GetString("WriteExcelCell_Msg_GetCellError", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriteExcelCell_Msg_NoVariableForColumn() As String
            Get
                Return ResourceManager.GetString("WriteExcelCell_Msg_NoVariableForColumn", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriteExcelCell_Msg_NoVariableForLine() As String
            Get
                Return ResourceManager.GetString("WriteExcelCell_Msg_NoVariableForLine", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriteExcelCell_Msg_NoVariableForSheet() As String
            Get
                Return ResourceManager.GetString("WriteExcelCell_Msg_NoVariableForSheet", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriteExcelCell_Msg_NoVariableForValue() As String
            Get
                Return ResourceManager.GetString("WriteExcelCell_Msg_NoVariableForValue", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriteExcelCell_Msg_OpenWorksheetError() As String
            Get
                Return ResourceManager.GetString("WriteExcelCell_Msg_OpenWorksheetError", Culture)
            End Get
        End Property

    End Class

End Namespace
