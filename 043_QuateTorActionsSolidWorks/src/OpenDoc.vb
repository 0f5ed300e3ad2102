' Opens a file in a SolidWorks instance that an earlier step stored in a named run-context
' variable. Run first checks that the variable holds a SldWorks object. It then resolves the file
' path and checks that its folder and the file exist. Native SolidWorks extensions go through
' OpenSwxFormat, which uses OpenDoc7; every other extension goes through ImportOtherFormat, which
' uses LoadFile4. Both report an error code back through a ByRef argument, and Run turns a missing
' document or any nonzero code into an exception before activating the opened document. The
' OpenReadOnly, Silent and Mode properties only affect the native path.
Imports System.ComponentModel
Imports System.IO
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Action("{AC16F32A-38B3-4754-96DD-0EEDCB701B02}", Name:="OpenDoc",
        Title:="OpenDoc_Title", Description:="OpenDoc_Description", Category:="Global_Category_SolidWorksDocument", Position:=10, UseTimeout:=True)>
Public Class OpenDoc
    Implements IAction

#Region "Properties"

    ''' <summary>
    ''' Holds the name of the context variable, not the application object itself; Run reads the
    ''' SldWorks instance with context.Variable.Get under this name.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <PropertyOrder(1), Variable(True), Required()>
    Public Property SolidWorks As String = "SOLIDWORKS"

    ''' <summary>
    ''' May contain variable references; Run expands them with context.Variable.Resolve and then
    ''' completes the path with context.PathCompletion before any existence check.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("OpenDoc_FilePath_DisplayName")>
    <Description("OpenDoc_FilePath_Description")>
    <PropertyOrder(2), Variable(False), Required()>
    Public Property FilePath As String = ""

    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("OpenDoc_ReadOnly_DisplayName")>
    <Description("OpenDoc_ReadOnly_Description")>
    <PropertyOrder(1)>
    Public Property OpenReadOnly As Boolean = False

    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("OpenDoc_IgnoreNotifications_DisplayName")>
    <Description("OpenDoc_IgnoreNotifications_Description")>
    <PropertyOrder(2)>
    Public Property Silent As Boolean = True

    ''' <summary>
    ''' Selects which DocumentSpecification flags OpenSwxFormat sets; imported formats ignore it.
    ''' </summary>
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("OpenDoc_OpenMode_DisplayName")>
    <Description("OpenDoc_OpenMode_Description")>
    <DefaultValue(SwxOpenMode.Resolved)>
    <PropertyOrder(3)>
    Public Property Mode As SwxOpenMode = SwxOpenMode.Resolved

#End Region

#Region "Implementation of IAction"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        If String.IsNullOrEmpty(SolidWorks) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        End If

        ' Checked before the cast so that an empty variable gives a different message from a
        ' variable holding the wrong type.
        If context.Variable.[Get](SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End If

        Dim swApp As SldWorks

        Try
            ' DirectCast throws when the variable holds something other than SldWorks; the catch
            ' rethrows with the variable name in the message.
            swApp = DirectCast(context.Variable.[Get](SolidWorks), SldWorks)
        Catch e As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        Dim resolvedPath As String

        Try

            resolvedPath = context.PathCompletion(context.Variable.Resolve(FilePath))

            ' The folder is checked before the file so that a wrong directory is reported
            ' separately from a missing file.
            If Not Directory.Exists(IO.Path.GetDirectoryName(resolvedPath)) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.OpenDoc_Msg_FilePathIsIncorrect, resolvedPath))
            End If

            If Not IO.File.Exists(resolvedPath) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.OpenDoc_Msg_FileDoesntExist, resolvedPath))
            End If

            Dim swDoc As ModelDoc2
            Dim dt As Date = Now
            ' Lowercased so that the lowercase Like patterns below also match names such as
            ' PART.SLDPRT.
            Dim extension As String = System.IO.Path.GetExtension(resolvedPath).ToLower
            Dim swErrors As Integer = 0

            ' ".sld*" covers every extension starting with .sld, including .sldlfp; for example
            ' "Part.STEP" gives ".step", matches no pattern and is imported instead.
            If extension Like ".sld*" Or extension Like ".prtdot" Or extension Like ".asmdot" Or extension Like ".drwdot" Or extension Like ".lfp" Then
                swDoc = OpenSwxFormat(swApp, resolvedPath, swErrors)
            Else
                swDoc = ImportOtherFormat(swApp, resolvedPath, swErrors)
            End If
            ' Only the open or import call is timed, and the span is stored under "LoadTimeSpan"
            ' even when the checks below then fail.
            Dim span As TimeSpan = Now.Subtract(dt)
            context.RunInfo("LoadTimeSpan") = span
            ' A missing document with no error code gets a generic message; a nonzero code is
            ' handled next instead.
            If swDoc Is Nothing AndAlso swErrors = 0 Then
                Throw New ApplicationException(String.Format(My.Resources.Language.OpenDoc_Msg_FileCouldntBeOpened, resolvedPath))
            End If

            ' A nonzero code fails the action even when a document object was returned.
            If swErrors > 0 Then
                Dim message As String
                If swErrors = swFileLoadError_e.swFileNotFoundError Then
                    message = My.Resources.Language.OpenDoc_Msg_FileNotFoundError
                Else
                    message = String.Format(My.Resources.Language.OpenDoc_Msg_FileCouldntBeOpenedWithError, resolvedPath, swErrors)
                End If
                Throw New ApplicationException(message)
            End If

            ' A document without a saved path is activated by its title instead; the error code
            ' ActivateDoc2 writes back is not checked.
            If String.IsNullOrEmpty(swDoc.GetPathName) Then
                swApp.ActivateDoc2(swDoc.GetTitle, True, swErrors)
            Else
                swApp.ActivateDoc2(swDoc.GetPathName, True, swErrors)
            End If

        Catch ex As Exception
            ' Every failure in the block, including the ApplicationExceptions raised above, is
            ' wrapped again with the full ex.ToString text as its message.
            Throw New ApplicationException(ex.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Starts from the specification GetOpenDocSpec builds for the path, overlays the action's
    ''' options, opens with OpenDoc7 and copies docSpec.Error into errors after the call.
    ''' </summary>
    Private Function OpenSwxFormat(swApp As SldWorks, path As String, Optional ByRef errors As Long = 0) As ModelDoc2
        Dim docSpec As DocumentSpecification
        docSpec = swApp.GetOpenDocSpec(path)
        With docSpec
            .ReadOnly = OpenReadOnly
            .Silent = Silent
            ' Extension tests here ignore case, so ".SLDLFP" is still forced to a part and
            ' ".drwdot" to a drawing.
            If IO.Path.GetExtension(path).Equals(".sldlfp", StringComparison.InvariantCultureIgnoreCase) Then
                .DocumentType = swDocumentTypes_e.swDocPART
            End If
            If IO.Path.GetExtension(path).Equals(".drwdot", StringComparison.InvariantCultureIgnoreCase) Then
                .DocumentType = swDocumentTypes_e.swDocDRAWING
            End If
            ' Only Resolved clears all four flags; each other mode sets one flag and leaves the
            ' rest as GetOpenDocSpec returned them, and Test matches no case, so the specification
            ' stays unchanged.
            Select Case Mode
                Case SwxOpenMode.Resolved
                    .UseLightWeightDefault = False
                    .LightWeight = False
                    .Selective = False
                    .ViewOnly = False
                Case SwxOpenMode.LightWeight
                    .UseLightWeightDefault = False
                    .LightWeight = True
                Case SwxOpenMode.QuickView
                    .Selective = True
                Case SwxOpenMode.LargeDesignReview
                    .ViewOnly = True
            End Select
        End With
        Dim newModel As ModelDoc2 = swApp.OpenDoc7(docSpec)
        errors = docSpec.Error
        Return newModel
    End Function

    ''' <summary>
    ''' Asks SolidWorks for import settings for the path, adjusts them and loads the file with
    ''' LoadFile4, which writes its error code into errors.
    ''' </summary>
    Private Function ImportOtherFormat(swApp As SldWorks, path As String, Optional ByRef errors As Long = 0) As ModelDoc2
        Dim fileData As Object = swApp.GetImportFileData(path)

        ' Only the exact extension ".step", in any casing, gets MapConfigurationData set.
        If String.Compare(IO.Path.GetExtension(path), ".step", ignoreCase:=True) = 0 Then
            fileData.MapConfigurationData = True
        End If

        Dim fileType As String
        ' A DXF file passes an empty argument string; every other extension passes "r".
        Select Case System.IO.Path.GetExtension(path).ToLower
            Case ".dxf"
                fileType = ""
            Case Else
                fileType = "r"
        End Select

        Return swApp.LoadFile4(path, fileType, fileData, errors)
    End Function

    Public Enum SwxOpenMode
        <Description("OpenDoc_OpenMode_Enum_Resolved")>
        Resolved
        <Description("OpenDoc_OpenMode_Enum_LightWeight")>
        LightWeight
        <Description("OpenDoc_OpenMode_Enum_QuickView")>
        QuickView
        <Description("OpenDoc_OpenMode_Enum_LargeDesignReview")>
        LargeDesignReview
        <Description("Testmodus Zeichnung mit Fehlern")>
        Test
    End Enum

#End Region
End Class
