namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the MouseMove event.
    /// </summary>
    public class _IEFIVue2DEvents_MouseMoveEvent
	{
		public double x;
		public double y;

		/// <summary>
		/// Coordinates are stored as received, with no validation or conversion.
		/// </summary>
		public _IEFIVue2DEvents_MouseMoveEvent(double x, double y)
		{
			this.x = x;
			this.y = y;
		}
	}
}
