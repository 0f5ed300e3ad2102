' Declares the contract that the three database classes implement and the wrapper calls: two
' Execute overloads for statements, Select_Entitys for query results, and ErrorRaised for
' reporting exceptions.
Imports System
Imports System.Collections.ObjectModel
Imports System.Data

Public Class clsIDatabaseInterface
    Interface IDatabaseConnection
        Function Execute(ByVal sSQL As String, Optional ByVal fRaiseDirectException As Boolean = False) As Boolean
        Function Execute(ByVal colSQL As Collection(Of String), Optional ByVal fRaiseDirectException As Boolean = False) As Boolean
        Function Select_Entitys(ByVal sSQL As String, Optional ByVal fRaiseDirectException As Boolean = False) As DataTable

        Event ErrorRaised(ex As Exception)

    End Interface
End Class
