/*
 * Holds the key and coordinates of a 3D mouse-move callback, stored by the constructor in public
 * fields.
 */
namespace AxCalroRix
{
    public class _IEFIVue3DEvents_MouseMoveEvent
    {
        public int key;
        public int x;
        public int y;

        public _IEFIVue3DEvents_MouseMoveEvent(int key, int x, int y)
        {
            this.key = key;
            this.x = x;
            this.y = y;
        }
    }
}
