' Runs the SolidWorks Design Checker add-in with a standard file and a report directory, using a
' SolidWorks instance held in a run variable. Run validates the variable and both paths, obtains
' the add-in from GetDesignCheckerAddIn, and sets user preference 319 to 3 around the late-bound
' RunDesignCheck5 call. The '@'-separated text returned by the call is parsed into four severity
' counts and copied into the named output variables. After that, the call's status code is turned
' into an exception for every listed non-zero value.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SOLROTIA.FrameWork.SolidWorks

<Action("{11D83468-8723-44DB-AFDE-53960767E965}", Name:="DesignChecker",
     Title:="DesignChecker_Title", Description:="DesignChecker_Description",
     Category:="DesignChecker_Category", Position:=4, UseTimeout:=True)>
Public Class DesignChecker
    Implements IAction

    Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim swApp As SldWorks
        Dim swp As Object
        ' Starts at 3 so that, if reading the preference fails, the Finally block sees no change
        ' and writes nothing back.
        Dim DefaultBehavior As Integer = 3

        ' These stay 0 when the add-in returns no text or fewer fields than expected.
        Dim Countcritical As Integer = 0
        Dim Counthigh As Integer = 0
        Dim Countmid As Integer = 0
        Dim Countlow As Integer = 0
        ' Three separate checks give three messages: no variable name, a variable holding nothing,
        ' and a value that cannot be cast to SldWorks.
        If String.IsNullOrEmpty(SolidWorks) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        End If

        If context.Variable.Get(SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End If

        Try
            swApp = CType(context.Variable.Get(SolidWorks), SldWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try
        ' Both the raw setting and its resolved value must be non-empty, so a variable that
        ' resolves to nothing is rejected too.
        If String.IsNullOrEmpty(StandardFile) OrElse String.IsNullOrEmpty(context.Variable.Resolve(StandardFile)) Then
            Throw New ApplicationException(My.Resources.Language.DesignChecker_Msg_NoStandardFile)
        End If
        If String.IsNullOrEmpty(ReportDirectory) OrElse String.IsNullOrEmpty(context.Variable.Resolve(ReportDirectory)) Then
            Throw New ApplicationException(My.Resources.Language.DesignChecker_Msg_NoReportDirectory)
        End If

        swp = GetDesignCheckerAddIn(swApp)
        If swp Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksDesignChecker, SolidWorks))
        End If

        Dim Ergebnis As Integer = 3
        Dim FehlerText As String = ""

        ' Paths are resolved through variables first and then completed by the context. The
        ' completed paths are what the add-in receives and what the status messages show.
        Dim report = context.PathCompletion(context.Variable.Resolve(ReportDirectory))
        Dim standard = context.PathCompletion(context.Variable.Resolve(StandardFile))
        Try
            ' Preference 319 is set to 3 only for the duration of the check. The Finally block
            ' restores the previous value only when it differed.
            DefaultBehavior = swApp.GetUserPreferenceIntegerValue(319)
            If DefaultBehavior <> 3 Then swApp.SetUserPreferenceIntegerValue(319, 3)

            Dim bAlwaysOverwrite As Boolean = False
            Dim bSilent As Boolean = False
            Dim nRichTextReport As Integer = 0


            ' swp is typed Object, so this call is bound at run time. Its status code is kept in
            ' Ergebnis and is only evaluated after the output variables have been written.
            Ergebnis = swp.RunDesignCheck5(standard, report, bAlwaysOverwrite, bSilent, AutoCorrect, nRichTextReport, FehlerText)
            If FehlerText IsNot Nothing AndAlso FehlerText <> "" Then
                ' Fields are numbered from 1. Without AutoCorrect, fields 1 to 4 hold the
                ' critical, high, medium and low counts; with AutoCorrect, fields 5 to 8 do. For
                ' example, "3@1@0@2" without AutoCorrect gives 3, 1, 0 and 2. Further fields are
                ' ignored, and Val turns non-numeric text into 0.
                Dim myArray As String() = FehlerText.Split("@")
                Dim i As Integer = 0
                Dim korrektur As Integer = 0
                If AutoCorrect Then korrektur = 4
                For Each element As String In myArray
                    i += 1
                    Select Case i
                        Case 1 + korrektur
                            Countcritical = Val(element)
                        Case 2 + korrektur
                            Counthigh = Val(element)
                        Case 3 + korrektur
                            Countmid = Val(element)
                        Case 4 + korrektur
                            Countlow = Val(element)
                        Case Else

                    End Select

                Next

            End If
        Catch ex As Exception
            ' Any failure, including one while parsing, is wrapped with the original as inner
            ' exception, and the Finally block still restores the preference.
            Throw New ApplicationException(My.Resources.Language.DesignChecker_Msg_Error, ex)
        Finally
            If DefaultBehavior <> 3 Then swApp.SetUserPreferenceIntegerValue(319, DefaultBehavior)
        End Try

        ' Outputs are written only for names that are set, and before the status code is checked,
        ' so they keep the counts even when a status exception follows.
        If String.IsNullOrEmpty(Me.ErrorCountCritical) = False Then
            context.Variable.Set(Me.ErrorCountCritical, Countcritical)
        End If

        If String.IsNullOrEmpty(Me.ErrorCountHigh) = False Then
            context.Variable.Set(Me.ErrorCountHigh, Counthigh)
        End If

        If String.IsNullOrEmpty(Me.ErrorCountMedium) = False Then
            context.Variable.Set(Me.ErrorCountMedium, Countmid)
        End If

        If String.IsNullOrEmpty(Me.ErrorCountLow) = False Then
            context.Variable.Set(Me.ErrorCountLow, Countlow)
        End If

        If String.IsNullOrEmpty(Me.ErrorCountTotal) = False Then
            ' The total is the sum of the four parsed counts.
            context.Variable.Set(Me.ErrorCountTotal, (Countcritical + Counthigh + Countmid + Countlow))
        End If


        ' Each listed non-zero status becomes an exception with its own message. A status of 0, or
        ' any value not listed, lets the action finish normally.
        Select Case Ergebnis

            Case -1
                Throw New ApplicationException(My.Resources.Language.DesignChecker_Msg_UnknownError)

            Case 1
                Throw New ApplicationException(String.Format(My.Resources.Language.DesignChecker_Msg_ReportAlreadyExists, report))

            Case 2

                Throw New ApplicationException(String.Format(My.Resources.Language.DesignChecker_Msg_ErrorCreatingReportDirectory, report))

            Case 3

                Throw New ApplicationException(My.Resources.Language.Gloabl_Msg_NoDocument)

            Case 4

                Throw New ApplicationException(String.Format(My.Resources.Language.DesignChecker_Msg_NoStandardFile, standard))

            Case 5

                Throw New ApplicationException(String.Format(My.Resources.Language.DesignChecker_Msg_ReportNameIsInvalid, report))

            Case 6
                Throw New ApplicationException(String.Format(My.Resources.Language.DesignChecker_Msg_StandardFileIsInvalid, standard))


            Case 7

                Throw New ApplicationException(My.Resources.Language.DesignChecker_Msg_AlreadyRunning)

            Case 8
                Throw New ApplicationException(My.Resources.Language.DesignChecker_Msg_ApiError)

            Case 0


        End Select

    End Sub

    ''' <summary>
    ''' Builds the add-in's ProgID from the running SolidWorks major version, asks SolidWorks for
    ''' that add-in object, and if none is returned loads it through Addin.GetAddin. Nothing comes
    ''' back when both attempts fail.
    ''' </summary>
    Private Function GetDesignCheckerAddIn(swapp As SldWorks) As Object
        Dim revision As Version = Nothing
        ' When the revision string does not parse, its first dot-separated part minus one is used
        ' with ".999.999", so a leading 30 becomes 29.999.999. If that still fails, hyphens are
        ' removed and the Version constructor throws on invalid text. A non-numeric leading part
        ' makes CInt throw, and that exception leaves Run unwrapped.
        If Not Version.TryParse(swapp.RevisionNumber(), revision) Then
            Dim elements = swapp.RevisionNumber()
            elements = (CInt(elements.Split(".").First) - 1).ToString & ".999.999"
            If Not Version.TryParse(elements, revision) Then
                revision = New Version(elements.Replace("-", ""))
            End If
        End If

        ' The ProgID suffix is the major version plus 1992, so a major of 30 gives
        ' SWDesignChecker.SWDesignCheck.2022.
        Dim lYear As Integer = revision.Major + 1992
        Dim strAddinProgID As String = String.Format("SWDesignChecker.SWDesignCheck.{0}", lYear.ToString)

        Dim swp = swapp.GetAddInObject(strAddinProgID)

        If swp Is Nothing Then
            ' The load error code is not inspected here; Run reacts only to a Nothing result.
            Dim lError As Addin.LoadAddinError
            swp = Addin.GetAddin(strAddinProgID, swapp, lError)
        End If

        Return swp
    End Function

    ''' <summary>
    ''' Holds the name of the run variable that contains the SolidWorks instance, not the instance
    ''' itself. Run reads it with Variable.Get.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Top)>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("PropertyActions_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property SolidWorks As String = "SOLIDWORKS"

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Top)>
    <DisplayName("DesignChecker_StandardFile_DisplayName")>
    <Description("DesignChecker_StandardFile_Description")>
    <PropertyOrder(2)>
    <File(FileAttribute.FileDialog.Open, "DesignChecker_StandardFile_Title", "")>
    <Required>
    Public Property StandardFile As String = ""

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Top)>
    <DisplayName("DesignChecker_ReportDirectory_DisplayName")>
    <Description("DesignChecker_ReportDirectory_Description")>
    <PropertyOrder(3)>
    <File(FileAttribute.FileDialog.Directory, "DesignChecker_ReportDirectory_Title", "DesignChecker_ReportDirectory_Filter")>
    <Required>
    Public Property ReportDirectory As String = ""

    ''' <summary>
    ''' Also shifts which '@' fields Run reads as counts.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Top)>
    <DisplayName("DesignChecker_AutoCorrect_DisplayName")>
    <Description("DesignChecker_AutoCorrect_Description")>
    <PropertyOrder(4)>
    Public Property AutoCorrect As Boolean = False


    ''' <summary>
    ''' Name of the variable that receives the count. The default is Nothing, which Run treats as no
    ''' output, and the same holds for the other count properties below.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Middle)>
    <DisplayName("DesignChecker_ErrorCountCritical_DisplayName")>
    <Description("DesignChecker_ErrorCountCritical_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property ErrorCountCritical As String

    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Middle)>
    <DisplayName("DesignChecker_ErrorCountHigh_DisplayName")>
    <Description("DesignChecker_ErrorCountHigh_Description")>
    <PropertyOrder(2)>
    <Variable(True)>
    Public Property ErrorCountHigh As String

    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Middle)>
    <DisplayName("DesignChecker_ErrorCountMedium_DisplayName")>
    <Description("DesignChecker_ErrorCountMedium_Description")>
    <PropertyOrder(3)>
    <Variable(True)>
    Public Property ErrorCountMedium As String

    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Middle)>
    <DisplayName("DesignChecker_ErrorCountLow_DisplayName")>
    <Description("DesignChecker_ErrorCountLow_Description")>
    <PropertyOrder(4)>
    <Variable(True)>
    Public Property ErrorCountLow As String

    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Middle)>
    <DisplayName("DesignChecker_ErrorCountTotal_DisplayName")>
    <Description("DesignChecker_ErrorCountTotal_Description")>
    <PropertyOrder(5)>
    <Variable(True)>
    Public Property ErrorCountTotal As String

End Class
