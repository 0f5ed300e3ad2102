' Wraps the AdvTree control so that a refresh, an item refresh or a data source change also raises
' RefreshCalled.
Imports System.Windows.Forms
Class SolrotiaTree
    Inherits DevComponents.AdvTree.AdvTree

    Public Event RefreshCalled()

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' Raised after the base call, so handlers see the refreshed tree.
        RaiseEvent RefreshCalled()
    End Sub

    Public Overrides Sub RefreshItems()
        MyBase.RefreshItems()
        RaiseEvent RefreshCalled()
    End Sub


    Protected Overrides Sub OnDataSourceChanged(e As EventArgs)
        MyBase.OnDataSourceChanged(e)
        RaiseEvent RefreshCalled()

    End Sub
End Class
