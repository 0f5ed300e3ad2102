/*
 * Declares the handler signature for 3D mouse-move events; the multicaster passes the control as
 * sender.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue3DEvents_MouseMoveEventHandler(object sender, _IEFIVue3DEvents_MouseMoveEvent e);
}
