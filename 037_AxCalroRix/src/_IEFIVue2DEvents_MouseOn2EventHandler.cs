/*
 * Declares the handler signature for 2D MouseOn2 events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_MouseOn2EventHandler(object sender, _IEFIVue2DEvents_MouseOn2Event e);
}
