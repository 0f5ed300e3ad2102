/*
 * Declares the handler signature for 2D mouse-down events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_MouseDownEventHandler(object sender, _IEFIVue2DEvents_MouseDownEvent e);
}
