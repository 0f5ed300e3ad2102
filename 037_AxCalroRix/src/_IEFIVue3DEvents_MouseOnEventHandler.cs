/*
 * Declares the handler signature for 3D mouse-on events; the multicaster passes the control as
 * sender.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue3DEvents_MouseOnEventHandler(object sender, _IEFIVue3DEvents_MouseOnEvent e);
}
