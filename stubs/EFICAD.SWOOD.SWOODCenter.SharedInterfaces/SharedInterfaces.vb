' Stand-in for the SWOOD Center server's shared remoting contract (EFICAD.SWOOD.SWOODCenter.SharedInterfaces):
' the job queries a client sends and the service interface it sends them to.
Namespace EFICAD.SWOOD.SWOODCenter.SharedInterfaces

    Public Enum QueryType_e
        QT_CreatePartsJob = 1
    End Enum

    Public Interface ICommunicationService
        ''' <summary>Runs the queries and fills in their status (ByRef: remoting hands the filled-in queries back); 0 when all went through. Nothing only tests the connection.</summary>
        Function ExecuteJobsQueries(ByRef queries As SharedJobsQueries) As Integer
    End Interface

    <Serializable> Public Class SharedJobData
        Public m_SCJobArtCode As String
        Public m_ClientJobID As String
        Public m_SCStatus As String = ""
        Public m_SCError As String = ""
        Public ReadOnly m_Variables As New List(Of Tuple(Of String, Object, Data.DbType))

        Public Sub AddVariable(name As String, value As Object, type As Data.DbType)
            m_Variables.Add(Tuple.Create(name, value, type))
        End Sub
    End Class

    <Serializable> Public Class SharedJobQuery
        Public QueryType As QueryType_e
        Public m_JobData As SharedJobData
        Public m_QueryProperties As Dictionary(Of String, Object)
        ''' <summary>1 once the server has handled the query.</summary>
        Public m_QueryStatus As Integer
    End Class

    ''' <summary>The queries of one call; Item counts from 1.</summary>
    <Serializable> Public Class SharedJobsQueries
        Private ReadOnly _items As New List(Of SharedJobQuery)

        Public Sub Add(query As SharedJobQuery)
            _items.Add(query)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SharedJobQuery
            Get
                Return _items(index - 1)
            End Get
        End Property
    End Class

End Namespace
