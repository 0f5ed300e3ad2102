' Picks one of three back-end classes from a connection type and passes every public call to it,
' so callers use one object whatever the database. Execute and Select_Entitys go through to the
' chosen object. Any exception that escapes the back end becomes the ErrorRaised event, with a
' False or empty-table result. Errors the back end reports through its own ErrorRaised event are
' forwarded through the same event, so a caller subscribes in one place.
Imports System
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OracleClient
Imports System.Data.SqlClient



Public Class clsDatabaseConnection

    Private WithEvents oDatabaseObject As clsIDatabaseInterface.IDatabaseConnection
    ' Exceptions der Funktionen hier weiter behandeln
    ' Ansonsten über eingestelltes delegate
    Public Event ErrorRaised(ex As Exception)
    ''' <summary>
    ''' Create the correct database connection object - SQL, ODBC or ORACLE
    ''' </summary>
    ''' <param name="oConnectionType">enum defined in clsDatabaseConnection Enum eConnectionType</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sConnectionstring As String, ByVal oConnectionType As eConnectionType)

        Try

            ' Any value other than ODBC or ORACLE creates the SQL Server back end, including SQL
            ' itself and an undefined value such as 0.
            Select Case oConnectionType
                Case eConnectionType.ODBC
                    oDatabaseObject = New clsODBCDatabase(sConnectionstring)
                Case eConnectionType.ORACLE
                    oDatabaseObject = New clsORACLEDatabase(sConnectionstring)
                Case Else
                    oDatabaseObject = New clsSQLDatabase(sConnectionstring)

            End Select

            If Not oDatabaseObject Is Nothing Then
                ' Forwarding the back end's event lets one subscription on this class receive
                ' errors from both sources.
                AddHandler oDatabaseObject.ErrorRaised, AddressOf ErrorRaisedFromDatabaseObject
            End If

        Catch ex As Exception
            RaiseEvent ErrorRaised(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Relays an error reported by the back end. Exceptions thrown by subscriber handlers are
    ''' swallowed so they do not travel back into the back end's catch block.
    ''' </summary>
    Private Sub ErrorRaisedFromDatabaseObject(ByVal oEX As Exception)

        Try
            RaiseEvent ErrorRaised(oEX)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' With fRaiseDirectException False, the back end raises the event itself and returns False.
    ''' With True, it throws, and the catch here raises the event and returns False. Either way the
    ''' caller gets one ErrorRaised and a False result, not the exception. If construction failed
    ''' and no back end exists, the resulting exception is reported the same way.
    ''' </summary>
    Public Function Execute(ByVal sSQL As String, Optional ByVal fRaiseDirectException As Boolean = False) As Boolean

        Try

            Execute = oDatabaseObject.Execute(sSQL, fRaiseDirectException)

        Catch ex As Exception
            RaiseEvent ErrorRaised(ex)

            Execute = False

        End Try

    End Function

    Public Function Execute(ByVal colSQL As Collection(Of String), Optional ByVal fRaiseDirectException As Boolean = False) As Boolean

        Try
            Execute = oDatabaseObject.Execute(colSQL, fRaiseDirectException)
        Catch ex As Exception
            RaiseEvent ErrorRaised(ex)
            Execute = False
        End Try

    End Function


    ''' <summary>
    ''' Values are explicit, so code that stores the type as a number sees 10, 20 or 30.
    ''' </summary>
    Public Enum eConnectionType
        SQL = 10
        ODBC = 20
        ORACLE = 30
    End Enum


    ''' <summary>
    ''' On any failure the result is an empty DataTable, so only the event tells a failed query from
    ''' one with no rows.
    ''' </summary>
    Public Function Select_Entitys(sSQL As String, Optional ByVal fRaiseDirectException As Boolean = False) As DataTable
        Try

            Select_Entitys = oDatabaseObject.Select_Entitys(sSQL, fRaiseDirectException)

        Catch ex As Exception
            RaiseEvent ErrorRaised(ex)

            Select_Entitys = New DataTable
        End Try
    End Function

End Class
