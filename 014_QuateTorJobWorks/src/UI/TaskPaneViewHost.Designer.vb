Namespace UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TaskPaneViewHost
    Inherits System.Windows.Forms.UserControl

#Region " Vom Windows Form-Designer generierter Code "
    'Das Formular überschreibt den Löschvorgang der Basisklasse und führt einige Bereinigungen aus.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    ' Das Bearbeiten dieser Prozedur ist mit dem Windows Form-Designer möglich.  
    ' Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'JobworksTaskPaneView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.ForeColor = System.Drawing.Color.Transparent
        Me.Name = "JobworksTaskPaneView"
        Me.Size = New System.Drawing.Size(285, 762)
        Me.ResumeLayout(False)

    End Sub
    Private components As System.ComponentModel.IContainer

#End Region

End Class
End Namespace
