namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the MouseSelection event.
    /// </summary>
    public class _IEFIVue2DEvents_MouseSelectionEvent
	{
		public object selection;

		/// <summary>
		/// The selection object is stored as given, so a null selection reaches handlers unchanged.
		/// </summary>
		public _IEFIVue2DEvents_MouseSelectionEvent(object selection)
		{
			this.selection = selection;
		}
	}
}
