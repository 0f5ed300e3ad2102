namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the MouseDown event.
    /// </summary>
    public class _IEFIVue2DEvents_MouseDownEvent
	{
		public int button;
		public double x;
		public double y;

		/// <summary>
		/// Values are stored exactly as the component passed them; no range check or conversion of
		/// button or coordinates happens here.
		/// </summary>
		public _IEFIVue2DEvents_MouseDownEvent(int button, double x, double y)
		{
			this.button = button;
			this.x = x;
			this.y = y;
		}
	}
}
