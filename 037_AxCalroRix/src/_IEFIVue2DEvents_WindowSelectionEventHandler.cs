/*
 * Declares the handler signature for 2D window-selection events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_WindowSelectionEventHandler(object sender, _IEFIVue2DEvents_WindowSelectionEvent e);
}
