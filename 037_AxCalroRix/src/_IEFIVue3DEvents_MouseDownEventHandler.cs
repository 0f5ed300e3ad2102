/*
 * Declares the handler signature for 3D mouse-down events; the multicaster passes the control as
 * sender.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue3DEvents_MouseDownEventHandler(object sender, _IEFIVue3DEvents_MouseDownEvent e);
}
