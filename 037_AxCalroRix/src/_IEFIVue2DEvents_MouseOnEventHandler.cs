/*
 * Declares the handler signature for 2D mouse-on events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_MouseOnEventHandler(object sender, _IEFIVue2DEvents_MouseOnEvent e);
}
