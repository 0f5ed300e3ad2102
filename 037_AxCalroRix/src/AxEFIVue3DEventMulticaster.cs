/*
 * Receives callbacks through the _IEFIVue3DEvents interface and forwards each one to the
 * AxEFIVue3D it was built with. Each method packs its arguments into the matching event object and
 * passes it to a Raise method on that parent. The parent is passed as the sender, so handlers see
 * the control rather than this forwarder. The only state is the parent reference set in the
 * constructor.
 */
using System.Runtime.InteropServices;
using CalroRix;

namespace AxCalroRix
{
    /// <summary>
    /// With ClassInterfaceType.None, COM sees only the implemented event interface, not a generated
    /// class interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxEFIVue3DEventMulticaster : _IEFIVue3DEvents
    {
        /// <summary>
        /// The constructor does not check this for null, so with a null parent every callback
        /// throws NullReferenceException when it raises.
        /// </summary>
        private AxEFIVue3D parent;

        public AxEFIVue3DEventMulticaster(AxEFIVue3D parent)
        {
            this.parent = parent;
        }

        public virtual void MouseDown(int button, int x, int y)
        {
            _IEFIVue3DEvents_MouseDownEvent e = new _IEFIVue3DEvents_MouseDownEvent(button, x, y);
            parent.RaiseOnMouseDownEvent(parent, e);
        }

        public virtual void MouseMove(int key, int x, int y)
        {
            _IEFIVue3DEvents_MouseMoveEvent e = new _IEFIVue3DEvents_MouseMoveEvent(key, x, y);
            parent.RaiseOnMouseMoveEvent(parent, e);
        }

        /// <summary>
        /// The selection object is stored in the event as received.
        /// </summary>
        public virtual void MouseSelection(int key, int x, int y, object selection)
        {
            _IEFIVue3DEvents_MouseSelectionEvent e = new _IEFIVue3DEvents_MouseSelectionEvent(key, x, y, selection);
            parent.RaiseOnMouseSelection(parent, e);
        }

        public virtual void MouseOn(int key, int x, int y, object selection)
        {
            _IEFIVue3DEvents_MouseOnEvent e = new _IEFIVue3DEvents_MouseOnEvent(key, x, y, selection);
            parent.RaiseOnMouseOn(parent, e);
        }

        public virtual void MouseUp(int button, int x, int y)
        {
            _IEFIVue3DEvents_MouseUpEvent e = new _IEFIVue3DEvents_MouseUpEvent(button, x, y);
            parent.RaiseOnMouseUpEvent(parent, e);
        }

        /// <summary>
        /// Unlike the mouse callbacks, this one carries no coordinates, only a key, a box object
        /// and a selection object.
        /// </summary>
        public virtual void WindowSelection(int key, object box, object selection)
        {
            _IEFIVue3DEvents_WindowSelectionEvent e = new _IEFIVue3DEvents_WindowSelectionEvent(key, box, selection);
            parent.RaiseOnWindowSelectionEvent(parent, e);
        }
    }
}
