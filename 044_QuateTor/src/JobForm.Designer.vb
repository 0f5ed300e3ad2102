<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents IconDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle2 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents cmsJob As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents picSearch As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTipText As System.Windows.Forms.ToolTip
    Private NlogViewer As Object ' NlogViewerWpf, or the WinForms LogList where WPF cannot run (JobForm.LogViewer.vb)
    Friend WithEvents TableLayoutPanelActions As TableLayoutPanel
    Friend WithEvents cmdEditor As Button

    Private Const CDescriptionToolstipMaxLen As Integer = 500
    Private _filteredActionList As List(Of Action)
    Private _jobSearch As Search
    Private ReadOnly _styleNormal As DevComponents.DotNetBar.ElementStyle
    Private ReadOnly _styleDisabled As DevComponents.DotNetBar.ElementStyle
    Private ReadOnly _styleBack As DevComponents.DotNetBar.ElementStyle
    Private ReadOnly _styleRightAligned As DevComponents.DotNetBar.ElementStyle
    Private ReadOnly _styleDebug As DevComponents.DotNetBar.ElementStyle

    Public Event MenuState As MenuStateEventHandler
    Public Event RunState As RunStateEventHandler
    Public Event JobStart As JobStartEventHandler
    Public Event JobEnd As JobEndEventHandler
    Public Event Message As MessageEventHandler
    Public Event LicenseChanged As LicenseChangedEventHandler
    Public Event JobSaved As JobSavedEventHandler
    Public Event JobLoaded As JobLoadedEventHandler

    Private _refreshing As Boolean
End Class
