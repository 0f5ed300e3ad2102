/*
 * Declares the handler signature for 3D mouse-selection events; the multicaster passes the control
 * as sender.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue3DEvents_MouseSelectionEventHandler(object sender, _IEFIVue3DEvents_MouseSelectionEvent e);
}
