/*
 * Declares the handler signature for 3D window-selection events; the multicaster passes the
 * control as sender.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue3DEvents_WindowSelectionEventHandler(object sender, _IEFIVue3DEvents_WindowSelectionEvent e);
}
