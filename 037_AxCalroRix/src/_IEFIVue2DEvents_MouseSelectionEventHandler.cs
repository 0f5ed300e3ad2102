/*
 * Declares the handler signature for 2D mouse-selection events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_MouseSelectionEventHandler(object sender, _IEFIVue2DEvents_MouseSelectionEvent e);
}
