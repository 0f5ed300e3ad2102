namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the MouseOn2 event.
    /// </summary>
    public class _IEFIVue2DEvents_MouseOn2Event
	{
		public int key;
		public double x;
		public double y;
		public object selection;

		/// <summary>
		/// Same field set as the MouseSelection2 argument object, stored unchanged.
		/// </summary>
		public _IEFIVue2DEvents_MouseOn2Event(int key, double x, double y, object selection)
		{
			this.key = key;
			this.x = x;
			this.y = y;
			this.selection = selection;
		}
	}
}
