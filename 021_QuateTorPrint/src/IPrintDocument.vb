' Declares a printable document that loads from a file path, lists its pages, prints one given
' page and closes.
Imports System.Drawing.Printing

Public Interface IPrintDocument

    ReadOnly Property Pages As List(Of PrintDocumentPage)

    Sub Load(file As String)
    Sub Close()
    Sub PrintPage(page As PrintDocumentPage)

    ''' <summary>
    ''' Page and Copies default to one, Width and Height to zero.
    ''' </summary>
    Class PrintDocumentPage
        Public Page As Integer = 1
        Public Copies As Integer = 1
        Public Width As Double = 0
        Public Height As Double = 0
        Public OutputFormat As OutputFormat = Nothing
    End Class

End Interface
