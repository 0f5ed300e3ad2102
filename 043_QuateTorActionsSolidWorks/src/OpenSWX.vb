' Starts a SolidWorks instance and stores it in a named run-context variable for later actions to
' use. The Version setter normalizes user input. Run resolves the version and turns a year into
' the number used in the COM ProgID. It then attaches to any running instance of that version and
' hands it to Application.StopSingleSwx, clears the variable, waits one second and launches the
' application. With AddIns set, the launch goes through Application.Start; otherwise it uses
' CreateObject. The variable is only filled once a SldWorks object exists, so a failed launch
' leaves it empty.
Imports System.ComponentModel
Imports SOLROTIA.FrameWork.SolidWorks
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

<Action("{865EFC54-80F3-4B5E-9D85-353E8A47BCE3}", Name:="OpenSolidWorks",
           Title:="OpenSolidWorks_Title", Description:="OpenSolidWorks_Description",
           Category:="Global_Category_SolidWorksApplication", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class OpenSWX
    Implements IAction


#Region "Properties"

    Private _version As String = String.Empty
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("OpenSolidWorks_Version_DisplayName")>
    <Description("OpenSolidWorks_Version_Description")>
    <List(False, True, "", "2010", "2011", "2012", "2013", "2014", "2015", "2016", "2017", "2018", "2019", "2020", "2021", "2022", "2023", "2024")>
    <PropertyOrder(1)>
    Public Property Version As String
        Get
            Return _version
        End Get
        Set(value As String)
            ' "0" means no version; the numbers 18 to 30 are turned into years by adding 1992, so
            ' "25" becomes "2017"; years and variable expressions are stored unchanged.
            Select Case value
                Case "0"
                    _version = String.Empty
                Case "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30"
                    _version = (Val(value) + 1992).ToString
                Case Else
                    _version = value
            End Select
        End Set
    End Property

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("OpenSolidWorks_LoadAddins_DisplayName")>
    <Description("OpenSolidWorks_LoadAddins_Description")>
    <DefaultValue(True)>
    <PropertyOrder(2)>
    Public Property AddIns As Boolean = True

    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <PropertyOrder(1), Variable(True), Required()>
    Public Property SolidWorks As String = "SOLIDWORKS"

#End Region

#Region "Implementation IAction"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        If String.IsNullOrEmpty(SolidWorks) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End If

        Dim swApp As SldWorks
        Dim resolvedVersion As String = context.Variable.Resolve(Me.Version)
        Dim iVersion As UInt16 = 0
        ' An empty result means no specific version; any text that does not parse as UInt16 stops
        ' the action.
        If Not String.IsNullOrEmpty(resolvedVersion) Then
            If Not UInt16.TryParse(resolvedVersion, iVersion) Then
                Throw New ApplicationException(String.Format("Die Version '{0}' ist ungültig.", resolvedVersion))
            Else
                ' Years are turned back into the ProgID number, so 2017 becomes 25 and gives
                ' "SldWorks.Application.25"; values up to 2002 are used as given.
                If iVersion > 2002 Then
                    iVersion -= 1992
                End If
            End If
        End If
        Try
            If iVersion = 0 Then
                ' GetObject without a path attaches to a running instance and throws when none is
                ' found; the catch below ignores that and any other failure in this block.
                swApp = TryCast(GetObject(, "SldWorks.Application"), SldWorks)
            Else
                swApp = TryCast(GetObject(, String.Format("SldWorks.Application.{0}", iVersion.ToString)), SldWorks)
            End If
            Application.StopSingleSwx(swApp, 5, False)
            swApp = Nothing
        Catch ex As Exception
            Err.Clear()
        End Try

        ' Cleared before starting, so that a later failure does not leave a previous instance in
        ' the variable.
        context.Variable.[Set](SolidWorks, Nothing)

        Threading.Thread.Sleep(1000)
        If AddIns Then
            Try
                ' iVersion is 0 when no version was given.
                swApp = Application.Start(iVersion)
            Catch ex As Exception
                Throw New ApplicationException(String.Format(My.Resources.Language.OpenSolidWorks_Msg_CouldntStartSolidWorks, resolvedVersion), ex)
            End Try
        Else
            Try
                If String.IsNullOrEmpty(resolvedVersion) Then
                    swApp = TryCast(CreateObject("SldWorks.Application"), SldWorks)
                Else
                    swApp = TryCast(CreateObject(String.Format("SldWorks.Application.{0}", iVersion.ToString)), SldWorks)
                End If
            Catch ex As Exception
                Throw New ApplicationException(String.Format(My.Resources.Language.OpenSolidWorks_Msg_CouldntStartSolidWorks, resolvedVersion), ex)
            End Try
            ' A failure to make the window visible is ignored.
            Try
                swApp.Visible = True
            Catch e As Exception
            End Try
        End If
        ' TryCast yields Nothing when the created object is not SldWorks, which none of the
        ' catches above detect.
        If swApp Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.OpenSolidWorks_Msg_CouldntStartSolidWorks, resolvedVersion) & " (nothing).")
        End If
        ' OpenDoc reads the instance back from a variable of this name.
        context.Variable.[Set](SolidWorks, swApp)

    End Sub

#End Region
End Class
