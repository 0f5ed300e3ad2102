''' <summary>
''' Makes forward Tab select the next property entry, read by reflection from the third child
''' control's non-public entry list; other cases fall back to the standard Tab handling.
''' </summary>
Public Class SolrotiaPropertyGrid
	Inherits PropertyGrid

	Protected Overrides Function ProcessTabKey(forward As Boolean) As Boolean
		Dim xControl = Controls.Item(2)
		Dim xAllGridEntries = TryCast(xControl.[GetType]().GetField("allGridEntries", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(xControl), IEnumerable)
		If xAllGridEntries Is Nothing Then Return MyBase.ProcessTabKey(forward)
		Dim xList As List(Of GridItem) = xAllGridEntries.Cast(Of GridItem)().ToList()
		' IndexOf gives -1 when nothing is selected, so forward Tab then selects the first entry.
		Dim xIndex As Integer = xList.IndexOf(SelectedGridItem)

		If forward AndAlso xIndex < xList.Count - 1 Then
			xList(xIndex + 1).[Select]()
			Return True
		End If

		Return MyBase.ProcessTabKey(forward)
	End Function
End Class
