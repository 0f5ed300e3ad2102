/*
 * Declares the handler signature for 2D mouse-up events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_MouseUpEventHandler(object sender, _IEFIVue2DEvents_MouseUpEvent e);
}
