Imports System.Windows.Forms

Public Class SolrotiaPropertyGridTab : Inherits PropertyGrid

    ''' <summary>
    ''' Reads the private allGridEntries list of the grid view, assumed to be Controls(2), so Tab
    ''' also reaches expanded child entries.
    ''' </summary>
    Protected Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        ' The allGridEntries collection contains all of the GridEntry objects that 
        ' make up the GridView , including expanded subitems.

        ' Supposed that allGridEntries is the collection that contains the entries 
        ' of the first GridView of the PropertyGrid
        Dim ctrl As Control = Me.Controls(2)

        ' Get the FieldInfo structure
        Dim allGridEntriesField As System.Reflection.FieldInfo = ctrl.GetType().GetField("allGridEntries",
           Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

        Dim gridEntriesEnumeration = TryCast(allGridEntriesField.GetValue(ctrl), IEnumerable)
        Dim allEntries As Generic.List(Of GridItem) = gridEntriesEnumeration.Cast(Of GridItem)().ToList()


        ' IndexOf gives -1 with no selection, so a forward Tab then selects the first entry.
        Dim selectedEntryIndex As Integer = allEntries.IndexOf(Me.SelectedGridItem)

        ' On the last entry, or for Shift+Tab, the base handling moves focus as usual.
        If forward AndAlso selectedEntryIndex < allEntries.Count - 1 Then
            allEntries(selectedEntryIndex + 1).Select()
            Return True
        End If

        ' Common case
        Return MyBase.ProcessTabKey(forward)

    End Function

End Class
