namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the WindowSelection event.
    /// </summary>
    public class _IEFIVue2DEvents_WindowSelectionEvent
	{
		public int key;
		public object rect;
		public object selection;

		/// <summary>
		/// rect and selection are held as plain objects, so handlers must cast them themselves.
		/// </summary>
		public _IEFIVue2DEvents_WindowSelectionEvent(int key, object rect, object selection)
		{
			this.key = key;
			this.rect = rect;
			this.selection = selection;
		}
	}
}
