/*
 * Holds the key, box and selection of a 3D window-selection callback; box and selection are typed
 * only as object.
 */
namespace AxCalroRix
{
    public class _IEFIVue3DEvents_WindowSelectionEvent
    {
        public int key;
        public object box;
        public object selection;

        public _IEFIVue3DEvents_WindowSelectionEvent(int key, object box, object selection)
        {
            this.key = key;
            this.box = box;
            this.selection = selection;
        }
    }
}
