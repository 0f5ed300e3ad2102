/*
 * Declares the handler signature for 2D PlusProche events: a sender plus event data.
 */
namespace AxCalroRix
{
    public delegate void _IEFIVue2DEvents_PlusProcheEventHandler(object sender, _IEFIVue2DEvents_PlusProcheEvent e);
}
