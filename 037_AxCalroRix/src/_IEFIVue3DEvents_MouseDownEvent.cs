/*
 * Holds the button and coordinates of a 3D mouse-down callback, stored by the constructor in
 * public, writable fields.
 */
namespace AxCalroRix
{
    public class _IEFIVue3DEvents_MouseDownEvent
    {
        public int button;
        public int x;
        public int y;

        public _IEFIVue3DEvents_MouseDownEvent(int button, int x, int y)
        {
            this.button = button;
            this.x = x;
            this.y = y;
        }
    }
}
