Imports System.IO
Imports System.Xml.Linq
Imports QuateTor.JobWorks.Events
Imports QuateTor.JobWorks.Events.EventHub
Imports SOLROTIA.FrameWork.EventHub
Imports Xunit
Imports Sw = SolidWorks.Interop.sldworks
Imports SwConst = SolidWorks.Interop.swconst

''' <summary>
''' What of the add-in runs here. ConnectToSW itself reads its settings through code that shows
''' WPF message boxes, which Mono cannot load; the document events and the command group it
''' builds are tried with the host stand-in.
''' </summary>
Public Class AddinTests
    Implements ISubscriber(Of GlobalEventHubs.PartSaveNotification)

    Private ReadOnly _saved As New List(Of GlobalEventHubs.PartSaveNotification)

    Private Sub Receive(subject As GlobalEventHubs.PartSaveNotification) Implements ISubscriber(Of GlobalEventHubs.PartSaveNotification).Receive
        _saved.Add(subject)
    End Sub

    <Fact>
    Public Sub PartSaveReachesTheHubUntilDetached()
        Dim part = Path.Combine(Path.GetTempPath(), "jw-" & Guid.NewGuid().ToString("N") & ".SLDPRT")
        Call <Document Type="1"><Configuration Name="Default"/></Document>.Save(part)
        Dim host As New Sw.SldWorksClass()
        Dim errors, warnings As Integer
        Dim doc = host.OpenDoc6(part, 1, 1, "", errors, warnings)
        Dim handler As New PartEventHandler(doc)
        GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.PartSaveNotification)(Me)
        Assert.True(doc.Save3(1, errors, warnings))
        handler.DetachEvents()
        doc.Save3(1, errors, warnings)
        GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.PartSaveNotification)(Me)
        Assert.Equal(part, _saved.Single().FileName)
        Assert.Same(doc, _saved.Single().Model)
        host.ExitApp()
    End Sub

    <Fact>
    Public Sub CommandGroupGetsItsTabsAndIds()
        Dim host As New Sw.SldWorksClass()
        Dim group As New UiManager.CmdGroup(5) With {.Title = "JobWorks"}
        group.Items.Add(New UiManager.CmdItem(1) With {.Name = "Stamp", .CallbackFunctionName = "RunJob(1)", .CommandTabDocTypeOption = {SwConst.swDocumentTypes_e.swDocPART}})
        group.Items.Add(UiManager.CmdItem.Spacer(SwConst.swCommandItemType_e.swMenuItem))
        group.Activate(host, 3)
        Dim manager = CType(host.GetCommandManager(3), Sw.ICommandManager)
        Assert.NotNull(manager.GetCommandTab(SwConst.swDocumentTypes_e.swDocPART, "JobWorks"))
        Dim ids As Object = Nothing
        Assert.True(manager.GetGroupDataFromRegistry(5, ids))
        Assert.Equal({1}, CType(ids, Integer()))
        group.Remove(host, 3)
        Assert.Equal(0, manager.RemoveCommandGroup2(5, True))
    End Sub

End Class
