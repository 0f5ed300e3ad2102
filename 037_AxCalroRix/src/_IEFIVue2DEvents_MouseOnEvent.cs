namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the MouseOn event.
    /// </summary>
    public class _IEFIVue2DEvents_MouseOnEvent
	{
		public object m_On;

		/// <summary>
		/// m_On is stored as given, null included.
		/// </summary>
		public _IEFIVue2DEvents_MouseOnEvent(object m_On)
		{
			this.m_On = m_On;
		}
	}
}
