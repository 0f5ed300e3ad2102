' Passes a file path, block name, Eigenschaft, value and rebuild flag to the WriteProperty method
' of a stored LogoCAD object. Run fetches the object by the name in LogoCAD, resolves all five
' inputs through the context and requires the file to exist before the call. Because every input
' is resolved before the existence check, a Rebuild value that does not convert fails before the
' path is tested.
Imports QuateTor.Interfaces
Imports System.IO
Imports System.ComponentModel


<Action("{6E8D2573-0964-455A-B784-2D2533B167A0}", Name:="LOGOCAD_WriteProperty", Title:="WRITE_PROPERTY_TITLE", Description:="WRITE_PROPERTY_DESCRIPTION", Category:="WRITE_PROPERTY_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsLOGOCAD_WriteProperty
    Implements IAction

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Try

            If Me.LogoCAD Is Nothing OrElse Me.LogoCAD.Length = 0 Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_MISSING)

            Dim oLogoCAD As GaldaBex.clsLogoCAD
            oLogoCAD = context.Variable.Get(Me.LogoCAD)
            If oLogoCAD Is Nothing Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_OBJECT_ERROR)

            Dim strFilePath As String
            strFilePath = context.Variable.Resolve(Me.FilePath)

            Dim strBlockName As String
            strBlockName = context.Variable.Resolve(Me.BlockName)

            Dim strEigenschaft As String
            ' Eigenschaft and Value default to empty and are not checked for emptiness here;
            ' whatever Resolve returns is passed on unchanged.
            strEigenschaft = context.Variable.Resolve(Me.Eigenschaft)

            Dim strValue As String
            strValue = context.Variable.Resolve(Me.Value)

            Dim bRebuild As Boolean
            ' The Boolean round trip here is the same as in the other actions: CStr gives "True"
            ' or "False", and CBool converts the resolved text back, so "0" becomes False and
            ' non-Boolean, non-numeric text throws.
            bRebuild = CBool(context.Variable.Resolve(CStr(Me.Rebuild)))

            ' Only the file path is validated. BlockName, Eigenschaft and Value reach
            ' WriteProperty unchecked, in the order file, block, Eigenschaft, value, rebuild.
            If File.Exists(strFilePath) = False Then Throw New ApplicationException(My.Resources.Language.FILE_OPEN_MESSAGE_SOURCEFILE_MISSING & " (" & strFilePath & ")")

            oLogoCAD.WriteProperty(strFilePath, strBlockName, strEigenschaft, strValue, bRebuild)

        Catch ex As Exception
            ' Every failure, including the missing-file and missing-object checks, leaves as an
            ' ApplicationException that carries only the original message.
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

    Private _LogoCAD As String = "LogoCAD"
    <Category("GLOBAL_CATEGORY_INPUT")>
    <DisplayName("GLOBAL_LOGOCAD")>
    <Description("GLOBAL_LOGOCAD_DESCRIPTION")>
    <DefaultValue("LogoCAD")>
    <RequiredAttribute()>
    <VariableAttribute(True)>
    Public Property LogoCAD As String
        Get
            Return _LogoCAD
        End Get
        Set(value As String)
            _LogoCAD = value
        End Set
    End Property

    Private _FilePath As String = String.Empty
    <Category("GLOBAL_CATEGORY_INPUT")>
    <DisplayName("WRITE_PROPERTY_SOURCEPATH_TITLE")>
    <Description("WRITE_PROPERTY_SOURCEPATH_DESCRIPTION")>
    <DefaultValue("")>
    <RequiredAttribute()>
    <VariableAttribute(False)>
    Public Property FilePath As String
        Get
            Return _FilePath
        End Get
        Set(value As String)
            _FilePath = value
        End Set
    End Property

    ''' <summary>
    ''' The default block name DRW comes from this initializer; the DefaultValue attribute only
    ''' describes it and must be kept equal to it.
    ''' </summary>
    Private _BlockName As String = "DRW"
    <Category("GLOBAL_CATEGORY_INPUT")>
    <DisplayName("WRITE_PROPERTY_BLOCKNAME_TITLE")>
    <Description("WRITE_PROPERTY_BLOCKNAME_DESCRIPTION")>
    <DefaultValue("DRW")>
    <RequiredAttribute()>
    <VariableAttribute(False)>
    Public Property BlockName As String
        Get
            Return _BlockName
        End Get
        Set(value As String)
            _BlockName = value
        End Set
    End Property

    Private _Eigenschaft As String = String.Empty
    <Category("GLOBAL_CATEGORY_INPUT")>
    <DisplayName("WRITE_PROPERTY_PROPERTY_TITLE")>
    <Description("WRITE_PROPERTY_PROPERTY_DESCRIPTION")>
    <DefaultValue("")>
    <RequiredAttribute()>
    <VariableAttribute(False)>
    Public Property Eigenschaft As String
        Get
            Return _Eigenschaft
        End Get
        Set(value As String)
            _Eigenschaft = value
        End Set
    End Property

    Private _Value As String = String.Empty
    <Category("GLOBAL_CATEGORY_INPUT")>
    <DisplayName("WRITE_PROPERTY_VALUE_TITLE")>
    <Description("WRITE_PROPERTY_VALUE_DESCRIPTION")>
    <DefaultValue("")>
    <RequiredAttribute()>
    <VariableAttribute(False)>
    Public Property Value As String
        Get
            Return _Value
        End Get
        Set(value As String)
            _Value = value
        End Set
    End Property


    ''' <summary>
    ''' New instances rebuild by default because of this initializer, matching DefaultValue(True).
    ''' </summary>
    Private _Rebuild As Boolean = True
    <Category("GLOBAL_CATEGORY_OPTIONS")>
    <DisplayName("WRITE_PROPERTY_REBUILD_TITLE")>
    <Description("WRITE_PROPERTY_REBUILD_DESCRIPTION")>
    <DefaultValue(True)>
    <VariableAttribute(False)>
    Public Property Rebuild As Boolean
        Get
            Return _Rebuild
        End Get
        Set(value As Boolean)
            _Rebuild = value
        End Set
    End Property


End Class
