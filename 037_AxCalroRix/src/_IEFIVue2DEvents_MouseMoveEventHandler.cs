/*
 * Declares the handler signature for 2D mouse-move events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_MouseMoveEventHandler(object sender, _IEFIVue2DEvents_MouseMoveEvent e);
}
