namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the MouseUp event.
    /// </summary>
    public class _IEFIVue2DEvents_MouseUpEvent
	{
		public int button;
		public double x;
		public double y;

		/// <summary>
		/// Same field set as the MouseDown argument object, filled in the same order.
		/// </summary>
		public _IEFIVue2DEvents_MouseUpEvent(int button, double x, double y)
		{
			this.button = button;
			this.x = x;
			this.y = y;
		}
	}
}
