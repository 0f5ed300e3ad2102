/*
 * Declares the handler signature for 3D mouse-up events; the multicaster passes the control as
 * sender.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue3DEvents_MouseUpEventHandler(object sender, _IEFIVue3DEvents_MouseUpEvent e);
}
