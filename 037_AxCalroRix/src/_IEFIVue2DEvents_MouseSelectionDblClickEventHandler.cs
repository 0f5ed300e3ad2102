/*
 * Declares the handler signature for 2D selection double-click events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_MouseSelectionDblClickEventHandler(object sender, _IEFIVue2DEvents_MouseSelectionDblClickEvent e);
}
