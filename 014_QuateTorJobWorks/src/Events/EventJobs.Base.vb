Imports SOLROTIA.FrameWork.MVVM.IOService

Namespace Events

    ''' <summary>
    ''' The jobs (job file paths) run on the events of one document kind: new, open, save and save
    ''' as. Each kind loads and saves them in its own section of the event job settings.
    ''' </summary>
    Public MustInherit Class EventJobs

        Public ReadOnly Property Name As String
        Protected ReadOnly Property FileService As IFileService

        Public Sub New(name As String, fileService As IFileService)
            Me.Name = name
            Me.FileService = fileService
        End Sub

        Public Property NewDocumentJob As String = String.Empty
        Public Property OpenDocumentJob As String = String.Empty
        Public Property SaveDocumentJob As String = String.Empty
        Public Property SaveDocumentAsJob As String = String.Empty

        Public ReadOnly Property UiEnabled As Boolean
            Get
                Return True
            End Get
        End Property

        Public MustOverride Sub Load()
        Public MustOverride Sub Save()

        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class

End Namespace
