''' <summary>
''' Holds fixed column-name strings as constants so code that reads or builds these columns shares
''' one spelling; being Const, the values are compiled into each caller.
''' </summary>
Public Class ViewBoxFields
    Public Const Index As String = "DPSGUID"
    Public Const Preview As String = "SOLROTIAPreview"
    Public Const Connection As String = "SOLROTIAConnection"
    Public Const Attribute As String = "SOLROTIAAttribute"
    Public Const ConnectedGuid As String = "SOLROTIAConnectedGUID"
    Public Const StructuredKey As String = "SOLROTIAStructuredKey"
    Public Const StructuredIcon As String = "SOLROTIAStructuredIcon"
    Public Const StructuredCol As String = "SOLROTIAStructuredCol"
    Public Const StructuredIndex As String = "SOLROTIAStructuredIndex"

End Class
