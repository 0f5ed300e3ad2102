' Starts the server through the add-in's API inside a running SolidWorks session. Run takes the
' SldWorks object from a context variable and makes sure the add-in is loaded through
' SwoodAddin.GetAddin. It then creates an API manager and calls RunSWOODCenterServer on it.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports System.Runtime.InteropServices.Marshal
Imports DPS.FrameWork.SolidWorks
Imports QuateTor.Actions.SWOOD
Imports EFICAD.SWOOD.Interop.API


<ActionAttribute("{C337BE23-70F2-44A5-8C71-3CB9BABAEF26}",
Name:="StartSwoodCenter",
Title:="StartSwoodCenter_Title",
Description:="StartSwoodCenter_Description",
Category:="Beta\SWOOD",
Position:=1)>
Public Class SwoodCenterStart
    Implements IAction

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property SolidWorks As String = "SOLIDWORKS"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim sw As Global.SolidWorks.Interop.sldworks.SldWorks
        sw = context.Variable.Get(Me.SolidWorks)
        If sw Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        End If

        Dim erradin As DPS.FrameWork.SolidWorks.Addin.LoadAddinError
        SwoodAddin.GetAddin(sw, erradin)

        ' Both ALREADYLOADED and NOERROR count as success. Any other load result stops the action
        ' before a manager is created.
        If erradin <> DPS.FrameWork.SolidWorks.Addin.LoadAddinError.ALREADYLOADED AndAlso erradin <> DPS.FrameWork.SolidWorks.Addin.LoadAddinError.NOERROR Then
            Throw New ApplicationException(My.Resources.Language.RunSwoodCenter_AddinNotLoaded)
        End If


        Dim swoodAPIMgr As Object

        ' If creating CSWOODAPIMgr throws, the error is swallowed and the variable stays Nothing,
        ' which selects CSWOODDPSAPIMgr below instead.
        Try
            swoodAPIMgr = New CSWOODAPIMgr
        Catch ex As Exception
        End Try

        If swoodAPIMgr Is Nothing Then
            swoodAPIMgr = New EFICAD.SWOOD.Interop.DPSAPI.CSWOODDPSAPIMgr
        End If

        ' swoodAPIMgr is typed Object, so this call is late bound and resolved at run time on
        ' whichever manager was created.
        swoodAPIMgr.RunSWOODCenterServer()

    End Sub
End Class
