' Builds a snapshot of the ViewBox configuration and stores it in a run variable for later actions
' to read. Run copies the global datasource and each class in ViewBox.ClassList into private info
' objects, along with each class's connected classes. A second pass then links each connected
' entry to the copied class that has the same Guid. The nested classes are plain property holders
' that implement the ViewBox info interfaces, so consumers read the stored object through those
' interfaces.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{D4D5198D-2F3C-4076-A6FB-9FBBC0E652FB}",
        Name:="ViewBoxDatasourceInfo", Title:="ViewBoxDatasourceInfo_Title", Category:="ViewBox_Category", Description:="ViewBoxDatasourceInfo_Description", Position:=6)>
Public Class ViewBoxDatasourceInfo : Implements IAction

    ''' <summary>
    ''' Variable for the ViewBox informations
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 1)>
    <DisplayName("ViewBoxDatasourceInfo_Informations_DisplayName")>
    <Description("ViewBoxDatasourceInfo_Informations_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property Informations As String = "ViewBox"

    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements IAction.Run
        ' Initialize ViewBox
        If Not Global.ViewBox.ViewBoxSettings.Initialized Then Global.ViewBox.ViewBoxSettings.Initialize()

        ' The top-level object exists before the loop, so each copied class can be appended to its
        ' Classes list in ClassList order.
        Dim vbInfo As New ViewBoxInformations With {.Datasource = Global.ViewBox.ViewBoxSettings.Datasource}

        ' Classes
        For Each vbClass In Global.ViewBox.ClassList.List
            Dim infoClass = New ViewBoxInfoClass With {
                .Guid = vbClass.Guid,
                .Name = vbClass.Name,
                .Description = vbClass.Description,
                .Index = vbClass.Datasource.Index,
                .Preview = vbClass.Datasource.Preview,
                .ViewRead = vbClass.Datasource.ViewRead,
                .ViewWrite = vbClass.Datasource.ViewWrite,
                .Datasource = vbClass.Datasource.Instance
            }
            vbInfo.Classes.Add(infoClass)

            ' Only Guid, Name and the two table names are taken here. The Class link stays Nothing
            ' until the resolve pass below, because its target may come later in ClassList.
            For Each dc In vbClass.ConnectedClasses
                Dim infoCConnClass = New ViewBoxInfoConnectedClass With {
                    .Guid = dc.Guid,
                    .Name = dc.Name,
                    .TableRead = dc.TableRead,
                    .TableWrite = dc.TableWrite
                }
                infoClass.ConnectedClasses.Add(infoCConnClass)
            Next
        Next

        ' Resolve Class
        For Each vbClass As ViewBoxInfoClass In vbInfo.Classes
            For Each vbConnClass As ViewBoxInfoConnectedClass In vbClass.ConnectedClasses
                ' This is a linear search over all copied classes for each connection. With
                ' duplicate Guids the first copied class wins, and a Guid that matches no copied
                ' class leaves Class as Nothing instead of failing. String.Equals is
                ' case-sensitive here, so "ab" does not match "AB".
                vbConnClass.Class = vbInfo.Classes.Select(Function(c) CType(c, ViewBoxInfoClass)).Where(Function(c) c.Guid.Equals(vbConnClass.Guid)).FirstOrDefault
            Next
        Next

        ' The snapshot is stored under the name held in Informations, "ViewBox" by default, so
        ' later actions must read it by that name.
        context.Variable.Set(Informations, vbInfo)
    End Sub

#Region "ViewBox Info Class"
    ''' <summary>
    ''' Classes starts as an empty list so Run can add to it directly, and Datasource is filled from
    ''' the global settings when Run creates the object.
    ''' </summary>
    Private Class ViewBoxInformations : Implements Global.ViewBox.IViewBoxInfo

        Public Property Classes As New List(Of Global.ViewBox.IViewBoxInfoClass) Implements Global.ViewBox.IViewBoxInfo.Classes
        Public Property Datasource As Global.ViewBox.IDatasource = Nothing Implements Global.ViewBox.IViewBoxInfo.Datasource
    End Class
    ''' <summary>
    ''' Mirrors one ViewBox class: its identity, its datasource view and index settings, the
    ''' datasource instance, and its outgoing connections.
    ''' </summary>
    Private Class ViewBoxInfoClass : Implements Global.ViewBox.IViewBoxInfoClass

        Public Property Guid As String = String.Empty Implements Global.ViewBox.IViewBoxInfoClass.Guid
        Public Property Name As String = String.Empty Implements Global.ViewBox.IViewBoxInfoClass.Name
        Public Property Description As String = String.Empty Implements Global.ViewBox.IViewBoxInfoClass.Description
        Public Property Index As String = String.Empty Implements Global.ViewBox.IViewBoxInfoClass.Index
        Public Property Preview As String = String.Empty Implements Global.ViewBox.IViewBoxInfoClass.Preview
        Public Property ViewRead As String = String.Empty Implements Global.ViewBox.IViewBoxInfoClass.ViewRead
        Public Property ViewWrite As String = String.Empty Implements Global.ViewBox.IViewBoxInfoClass.ViewWrite

        Public Property Datasource As Global.ViewBox.IDatasource = Nothing Implements Global.ViewBox.IViewBoxInfoClass.Datasource

        Public Property ConnectedClasses As New List(Of Global.ViewBox.IViewBoxInfoConnectedClass) Implements Global.ViewBox.IViewBoxInfoClass.ConnectedClasses
    End Class
    Private Class ViewBoxInfoConnectedClass : Implements Global.ViewBox.IViewBoxInfoConnectedClass

        Public Property Guid As String = String.Empty Implements Global.ViewBox.IViewBoxInfoConnectedClass.Guid
        Public Property Name As String = String.Empty Implements Global.ViewBox.IViewBoxInfoConnectedClass.Name

        Public Property TableRead As String = String.Empty Implements Global.ViewBox.IViewBoxInfoConnectedClass.TableRead
        Public Property TableWrite As String = String.Empty Implements Global.ViewBox.IViewBoxInfoConnectedClass.TableWrite

        ''' <summary>
        ''' Only the resolve pass in Run sets this; it stays Nothing when no copied class shares the
        ''' connection's Guid.
        ''' </summary>
        Public Property [Class] As Global.ViewBox.IViewBoxInfoClass = Nothing Implements Global.ViewBox.IViewBoxInfoConnectedClass.[Class]
    End Class
#End Region

End Class
