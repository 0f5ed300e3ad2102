namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the MouseSelection2 event.
    /// </summary>
    public class _IEFIVue2DEvents_MouseSelection2Event
	{
		public int key;
		public double x;
		public double y;
		public object selection;

		/// <summary>
		/// All four values are stored unchanged, in the same order as the event's parameters.
		/// </summary>
		public _IEFIVue2DEvents_MouseSelection2Event(int key, double x, double y, object selection)
		{
			this.key = key;
			this.x = x;
			this.y = y;
			this.selection = selection;
		}
	}
}
