namespace AxCalroRix
{
    /// <summary>
    /// Tuple-like helper for passing arguments to the MouseSelectionDblClick event.
    /// </summary>
    public class _IEFIVue2DEvents_MouseSelectionDblClickEvent
	{
		public object m_On;

		/// <summary>
		/// m_On is stored as given, with the same shape as the MouseOn argument object.
		/// </summary>
		public _IEFIVue2DEvents_MouseSelectionDblClickEvent(object m_On)
		{
			this.m_On = m_On;
		}
	}
}
