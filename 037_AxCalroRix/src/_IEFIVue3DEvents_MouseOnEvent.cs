/*
 * Holds the key, coordinates and selection of a 3D mouse-on callback in public fields; the
 * selection is typed only as object.
 */
namespace AxCalroRix
{
    public class _IEFIVue3DEvents_MouseOnEvent
    {
        public int key;
        public int x;
        public int y;
        public object selection;

        public _IEFIVue3DEvents_MouseOnEvent(int key, int x, int y, object selection)
        {
            this.key = key;
            this.x = x;
            this.y = y;
            this.selection = selection;
        }
    }
}
