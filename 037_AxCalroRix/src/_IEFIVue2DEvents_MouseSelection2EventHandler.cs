/*
 * Declares the handler signature for 2D MouseSelection2 events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_MouseSelection2EventHandler(object sender, _IEFIVue2DEvents_MouseSelection2Event e);
}
