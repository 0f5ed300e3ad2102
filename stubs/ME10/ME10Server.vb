' Stand-in for the ME10 2D CAD system (not rebuilt): its DDE service "ME10" keeps every macro
' command it is sent, the files it loads (a missing file is an error), the texts given to named
' info elements by CHANGE_TEXT, and writes the BMP/TIF/DXF/PDF files it is asked for as plain
' placeholder files. The macro language itself is not evaluated.
Imports System.IO
Imports System.Text.RegularExpressions
Imports NDde
Imports NDde.Server

Public Class ME10Server
    Inherits DdeServer

    Public ReadOnly Commands As New List(Of String)
    Public ReadOnly Loaded As New List(Of String)
    Public ReadOnly Properties As New Dictionary(Of String, String)
    Private _plotFile As String

    Public Sub New()
        MyBase.New("ME10")
    End Sub

    Protected Overrides Function OnExecute(conversation As DdeConversation, command As String) As ExecuteResult
        Commands.Add(command)
        Dim quoted = Regex.Match(command, "'([^']*)'").Groups(1).Value
        Dim words = command.Trim().Split(" "c)
        Select Case words(0).ToUpper()
            Case "LOAD"
                If Not File.Exists(quoted) Then Return ExecuteResult.NotProcessed
                Loaded.Add(quoted)
            Case "BITMAP_TO_FILE", "STORE"
                File.WriteAllText(quoted, words(1) & " of " & String.Join(", ", Loaded) & vbLf)
            Case "LET"
                If words(1).Equals("Sys_plot_filename_prefix", StringComparison.OrdinalIgnoreCase) Then _plotFile = quoted
            Case "PLOT_PLOT"
                File.WriteAllText(_plotFile, "PDF plot of " & String.Join(", ", Loaded) & vbLf)
            Case "INQ_SELECTED_ELEM"
                Dim m = Regex.Match(command, "INFOS \('([^']*)'\) END CHANGE_TEXT (.+?) GLOBAL")
                If m.Success Then Properties(m.Groups(1).Value) = m.Groups(2).Value.Trim("'"c)
        End Select
        Return ExecuteResult.Processed
    End Function

End Class
