Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Language
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.Actions.Beta.Language", GetType(Language).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property CADFeature_BOM_XML_Export() As String
            Get
                Return ResourceManager.GetString("CADFeature_BOM_XML_Export", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CADFeature_BOM_XML_Export_Category() As String
            Get
                Return ResourceManager.GetString("CADFeature_BOM_XML_Export_Category", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CADFeature_BOM_XML_Export_Description() As String
            Get
                Return ResourceManager.GetString("CADFeature_BOM_XML_Export_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CADFeature_BOM_XML_Export_Title() As String
            Get
                Return ResourceManager.GetString("CADFeature_BOM_XML_Export_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_Category() As String
            Get
                Return ResourceManager.GetString("DraftSight_Category", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDS_All_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDS_All_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDS_All_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDS_All_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDS_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDS_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDS_Title() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDS_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDS_WaitTime_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDS_WaitTime_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDS_WaitTime_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDS_WaitTime_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDSDoc_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDSDoc_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDSDoc_File_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDSDoc_File_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDSDoc_File_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDSDoc_File_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDSDoc_Title() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDSDoc_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDSDoc_Unsaved_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDSDoc_Unsaved_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_CloseDSDoc_Unsaved_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_CloseDSDoc_Unsaved_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_AllSheets_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_AllSheets_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_AllSheets_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_AllSheets_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_DocumentPath_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_DocumentPath_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_DocumentPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_DocumentPath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Msg_ErrorOccuredDuringExport() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Msg_ErrorOccuredDuringExport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Msg_NoSheetsDefined() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Msg_NoSheetsDefined", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Msg_NoSheetToExport() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Msg_NoSheetToExport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_PaperSize_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_PaperSize_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_PaperSize_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_PaperSize_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_PlotStyle_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_PlotStyle_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_PlotStyle_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_PlotStyle_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Sheets_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Sheets_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Sheets_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Sheets_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Title() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_GetOpenDS_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_GetOpenDS_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_GetOpenDS_Title() As String
            Get
                Return ResourceManager.GetString("DraftSight_GetOpenDS_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDS_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDS_Msg_CouldntStopDraftSight() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Msg_CouldntStopDraftSight", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDS_Msg_DSProNotAvailable() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Msg_DSProNotAvailable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDS_Msg_NoDSOnSystem() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Msg_NoDSOnSystem", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDS_Msg_NoOpenDSFound() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Msg_NoOpenDSFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDS_Title() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_DocumentPath_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_DocumentPath_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_DocumentPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_DocumentPath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeFound() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeOpened() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeOpened", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_ReadOnly_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_ReadOnly_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_ReadOnly_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_ReadOnly_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_Title() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_RunScript_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_RunScript_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_RunScript_ScriptPath_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_RunScript_ScriptPath_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_RunScript_ScriptPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_RunScript_ScriptPath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_RunScript_Title() As String
            Get
                Return ResourceManager.GetString("DraftSight_RunScript_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_DocumentPath_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_DocumentPath_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_DocumentPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_DocumentPath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_Msg_DocumentCouldNotBeSaved() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_Msg_DocumentCouldNotBeSaved", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Description() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_DisplayName() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_Default() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_Default", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R12_ASCII_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R12_ASCII_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R12_BINARY_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R12_BINARY_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R12_DWG() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R12_DWG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R13_ASCII_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R13_ASCII_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R13_BINARY_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R13_BINARY_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R13_DWG() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R13_DWG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R14_ASCII_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R14_ASCII_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R14_BINARY_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R14_BINARY_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R14_DWG() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R14_DWG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2000_R2002_ASCII_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2000_R2002_ASCII_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2000_R2002_BINARY_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2000_R2002_BINARY_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2000_R2002_DWG() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2000_R2002_DWG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2004_R2006_ASCII_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2004_R2006_ASCII_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2004_R2006_BINARY_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2004_R2006_BINARY_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2004_R2006_DWG() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2004_R2006_DWG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2007_R2009_ASCII_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2007_R2009_ASCII_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2007_R2009_BINARY_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2007_R2009_BINARY_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2007_R2009_DWG() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2007_R2009_DWG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_ASCII_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_ASCII_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_BINARY_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_BINARY_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_Default() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_Default", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_DWG() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_DWG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2013_ASCII_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2013_ASCII_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2013_BINARY_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2013_BINARY_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2013_DWG() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2013_DWG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2018_ASCII_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2018_ASCII_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2018_BINARY_DXF() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2018_BINARY_DXF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_R2018_DWG() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2018_DWG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_STANDARDS_DWS() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_STANDARDS_DWS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_SaveAsOption_Enum_TEMPLATE_DWT() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_SaveAsOption_Enum_TEMPLATE_DWT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_Title() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_BOM_XML_EXPORT_CATEGORY() As String
            Get
                Return ResourceManager.GetString("LANDETRA_BOM_XML_EXPORT_CATEGORY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_BOM_XML_Export_Title() As String
            Get
                Return ResourceManager.GetString("LANDETRA_BOM_XML_Export_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_Beta() As String
            Get
                Return ResourceManager.GetString("Global_Category_Beta", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_Datasource() As String
            Get
                Return ResourceManager.GetString("Global_Category_Datasource", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_Input() As String
            Get
                Return ResourceManager.GetString("Global_Category_Input", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_Options() As String
            Get
                Return ResourceManager.GetString("Global_Category_Options", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_Output() As String
            Get
                Return ResourceManager.GetString("Global_Category_Output", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Datasource_DefaultValue() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Datasource_Description() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Datasource_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_DPSTaksID_Description() As String
            Get
                Return ResourceManager.GetString("Global_DPSTaksID_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_DPSTaksID_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_DPSTaksID_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_MetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("Global_MetaDataAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_MetaDataAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_MetaDataAlias_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_AliasSetNameNotFound() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNameNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_AliasSetNotFound() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoAliasSets() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoAliasSets", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoAliasSets1() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoAliasSets1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoDatasourceInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDatasourceInVariable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoDatasourceInVariable1() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDatasourceInVariable1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoDocumentOpen() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDocumentOpen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoDpsTaksId() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDpsTaksId", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoRunningDraftSightInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoRunningDraftSightInVariable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoRunningSolidWorksInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoRunningSolidWorksInVariable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoSolidWorksInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoSolidWorksInVariable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoVariableForDatasource() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForDatasource", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoVariableForDatasource1() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForDatasource1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoVariableForSolidWorks() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForSolidWorks", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_OnlyMicrosoftSql() As String
            Get
                Return ResourceManager.GetString("Global_Msg_OnlyMicrosoftSql", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_ParentChildAlias_Description() As String
            Get
                Return ResourceManager.GetString("Global_ParentChildAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_ParentChildAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_ParentChildAlias_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_SolidWorks_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_SolidWorks_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_UseAliasSets_Description() As String
            Get
                Return ResourceManager.GetString("Global_UseAliasSets_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_UseAliasSets_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_UseAliasSets_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_XmlFilePath_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_XmlFilePath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_AddPrefix_Description() As String
            Get
                Return ResourceManager.GetString("PackAndGo_AddPrefix_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_AddPrefix_DisplayName() As String
            Get
                Return ResourceManager.GetString("PackAndGo_AddPrefix_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_AddSuffix_Description() As String
            Get
                Return ResourceManager.GetString("PackAndGo_AddSuffix_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_AddSuffix_DisplayName() As String
            Get
                Return ResourceManager.GetString("PackAndGo_AddSuffix_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_Description() As String
            Get
                Return ResourceManager.GetString("PackAndGo_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_FlattenToSingleFolder_Description() As String
            Get
                Return ResourceManager.GetString("PackAndGo_FlattenToSingleFolder_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_FlattenToSingleFolder_DisplayName() As String
            Get
                Return ResourceManager.GetString("PackAndGo_FlattenToSingleFolder_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_IncludeDrawings_Description() As String
            Get
                Return ResourceManager.GetString("PackAndGo_IncludeDrawings_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_IncludeDrawings_DisplayName() As String
            Get
                Return ResourceManager.GetString("PackAndGo_IncludeDrawings_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_IncludeSimulationResults_Description() As String
            Get
                Return ResourceManager.GetString("PackAndGo_IncludeSimulationResults_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_IncludeSimulationResults_DisplayName() As String
            Get
                Return ResourceManager.GetString("PackAndGo_IncludeSimulationResults_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_Msg_CouldNotOverwritten() As String
            Get
                Return ResourceManager.GetString("PackAndGo_Msg_CouldNotOverwritten", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_Msg_ErrorInFile() As String
            Get
                Return ResourceManager.GetString("PackAndGo_Msg_ErrorInFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_Msg_NoSaveDirectory() As String
            Get
                Return ResourceManager.GetString("PackAndGo_Msg_NoSaveDirectory", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_SaveDirectoryOrZip_Description() As String
            Get
                Return ResourceManager.GetString("PackAndGo_SaveDirectoryOrZip_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_SaveDirectoryOrZip_DisplayName() As String
            Get
                Return ResourceManager.GetString("PackAndGo_SaveDirectoryOrZip_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PackAndGo_Title() As String
            Get
                Return ResourceManager.GetString("PackAndGo_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PropertyActions_DraftSight_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_DraftSight_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PropertyActions_SolidWorks_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_SolidWorks_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PropertyActions_SolidWorks_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_SolidWorks_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PropertyActions_SourcePDF_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_SourcePDF_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PropertyActions_SourcePDF_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_SourcePDF_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PropertyActions_StampPDF_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_StampPDF_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PropertyActions_StampPDF_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_StampPDF_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PropertyActions_TargetPDF_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_TargetPDF_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PropertyActions_TargetPDF_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_TargetPDF_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_DeleteModifiedNotes_Description() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_DeleteModifiedNotes_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_DeleteModifiedNotes_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_DeleteModifiedNotes_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_Description() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA0_Description() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA0_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA0_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA0_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA1_Description() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA1_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA1_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA1_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA2_Description() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA2_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA2_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA2_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA3_Description() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA3_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA3_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA3_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA4h_Description() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA4h_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA4h_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA4h_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA4q_Description() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA4q_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_FormatA4q_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_FormatA4q_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_Msg_NoDrawingActive() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_Msg_NoDrawingActive", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_Msg_NoSheetFormatDefined() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_Msg_NoSheetFormatDefined", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_Msg_SheetFormatNotExists() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_Msg_SheetFormatNotExists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_Msg_SheetFormatSetError() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_Msg_SheetFormatSetError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_Msg_SheetFormatSetSuccessfully() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_Msg_SheetFormatSetSuccessfully", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReplaceSheetFormat_Title() As String
            Get
                Return ResourceManager.GetString("ReplaceSheetFormat_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RunSwoodCenter_AddinNotLoaded() As String
            Get
                Return ResourceManager.GetString("RunSwoodCenter_AddinNotLoaded", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetModelMaterial_AllConfigs_Description() As String
            Get
                Return ResourceManager.GetString("SetModelMaterial_AllConfigs_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetModelMaterial_AllConfigs_DisplayName() As String
            Get
                Return ResourceManager.GetString("SetModelMaterial_AllConfigs_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetModelMaterial_Description() As String
            Get
                Return ResourceManager.GetString("SetModelMaterial_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetModelMaterial_MaterialDataBaseName_Description() As String
            Get
                Return ResourceManager.GetString("SetModelMaterial_MaterialDataBaseName_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetModelMaterial_MaterialDataBaseName_DisplayName() As String
            Get
                Return ResourceManager.GetString("SetModelMaterial_MaterialDataBaseName_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetModelMaterial_MaterialName_Description() As String
            Get
                Return ResourceManager.GetString("SetModelMaterial_MaterialName_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetModelMaterial_MaterialName_DisplayName() As String
            Get
                Return ResourceManager.GetString("SetModelMaterial_MaterialName_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetModelMaterial_Title() As String
            Get
                Return ResourceManager.GetString("SetModelMaterial_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StampPDF_Description() As String
            Get
                Return ResourceManager.GetString("StampPDF_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StampPDF_Error_CouldNotDivideIntoPages() As String
            Get
                Return ResourceManager.GetString("StampPDF_Error_CouldNotDivideIntoPages", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StampPDF_Property_StampPosition_Description() As String
            Get
                Return ResourceManager.GetString("StampPDF_Property_StampPosition_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StampPDF_Property_StampPosition_DisplayName() As String
            Get
                Return ResourceManager.GetString("StampPDF_Property_StampPosition_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StampPDF_StampPosition_Enum_Overlayed() As String
            Get
                Return ResourceManager.GetString("StampPDF_StampPosition_Enum_Overlayed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StampPDF_StampPosition_Enum_Underlayed() As String
            Get
                Return ResourceManager.GetString("StampPDF_StampPosition_Enum_Underlayed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StampPDF_Title() As String
            Get
                Return ResourceManager.GetString("StampPDF_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StartSwoodCenter_Title() As String
            Get
                Return ResourceManager.GetString("StartSwoodCenter_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_ARTICLECOPY_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ARTICLECOPY_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_ARTICLECOPY_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ARTICLECOPY_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_ArticleCopyPath_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ArticleCopyPath_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_ArticleCopyPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ArticleCopyPath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_IPCName_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_IPCName_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_IPCName_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_IPCName_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_IPCName_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_IPCName_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_ServerType_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_ServerType_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_ServerType_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_ServerType_IPC() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_IPC", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_ServerType_TCP() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_TCP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_TCPHost_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPHost_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_TCPHost_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPHost_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_TCPHost_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPHost_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_TCPPort_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPPort_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_TCPPort_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPPort_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_TCPPort_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPPort_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_Title() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_TrackPerformance_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TrackPerformance_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SwoodCenterRun_TrackPerformance_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TrackPerformance_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property XmlImport_Description() As String
            Get
                Return ResourceManager.GetString("XmlImport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property XmlImport_MetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("XmlImport_MetaDataAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property XmlImport_MetaDataAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("XmlImport_MetaDataAlias_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property XmlImport_Title() As String
            Get
                Return ResourceManager.GetString("XmlImport_Title", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
