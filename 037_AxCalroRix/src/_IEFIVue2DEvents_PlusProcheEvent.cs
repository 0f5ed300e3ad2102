namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the PlusProche event.
    /// </summary>
    public class _IEFIVue2DEvents_PlusProcheEvent
	{
		public double t;
		public object pC;
		public object pP;
		public object v;
		public object a;

		/// <summary>
		/// Each argument is kept as received, with no copying of the object parameters.
		/// </summary>
		public _IEFIVue2DEvents_PlusProcheEvent(double t, object pC, object pP, object v, object a)
		{
			this.t = t;
			this.pC = pC;
			this.pP = pP;
			this.v = v;
			this.a = a;
		}
	}
}
