' Stand-in for the Excel host program (Excel.Application), which is not rebuilt: it keeps its open
' workbooks, whether it is shown, and whether it was quit.
<Global.System.Runtime.InteropServices.ProgId("Excel.Application")>
Public Class Application

    Public ReadOnly Property Workbooks As New Workbooks(Me)
    Public Property DisplayAlerts As Boolean = True
    Public Property Visible As Boolean
    ''' <summary>Set by Quit: the program has ended.</summary>
    Public Property HasQuit As Boolean

    ''' <summary>Ends the program; open workbooks are dropped unsaved.</summary>
    Public Sub Quit()
        Workbooks.Items.Clear()
        Visible = False
        HasQuit = True
    End Sub

End Class

''' <summary>The open workbooks of the program.</summary>
Public Class Workbooks

    Private ReadOnly _application As Application
    Friend ReadOnly Items As New List(Of Workbook)

    Friend Sub New(application As Application)
        _application = application
    End Sub

    ''' <summary>A new workbook with one empty sheet, named "Mappe" and its number, with no file yet.</summary>
    Public Function Add(Optional Template As Object = Nothing) As Workbook
        Dim wb As New Workbook(_application, SpreadsheetGear.Factory.GetWorkbook(), "Mappe" & (Items.Count + 1).ToString())
        Items.Add(wb)
        Return wb
    End Function

    ''' <summary>Opens an .xls or .xlsx file; a missing or unreadable file throws.</summary>
    Public Function Open(Filename As String) As Workbook
        Dim wb As New Workbook(_application, SpreadsheetGear.Factory.GetWorkbook(Filename), Global.System.IO.Path.GetFullPath(Filename))
        Items.Add(wb)
        Return wb
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

End Class
