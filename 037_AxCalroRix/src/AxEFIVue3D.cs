// Windows Forms wrapper of the 3D view control (CLSID 60FAFD53-5C0F-431E-A214-4F622423B4E7), the
// parent that AxEFIVue3DEventMulticaster raises its events on.

namespace AxCalroRix
{
    using System.ComponentModel;
    using System.Windows.Forms;

    [DesignTimeVisible(true)]
    [DefaultEvent("MouseDownEvent")]
    [Clsid("{60fafd53-5c0f-431e-a214-4f622423b4e7}")]
    public class AxEFIVue3D : AxHost
    {
        /// <summary>
        /// Interface of the native control, filled in by AttachInterfaces; CreateSink reads it as
        /// the source of the event connection, so it has to be set before CreateSink runs.
        /// </summary>
        private CalroRix.IEFIVue3D ocx;
        /// <summary>
        /// Receives the native control's event calls and passes each one to a RaiseOn method here.
        /// </summary>
        private AxEFIVue3DEventMulticaster eventMulticaster;
        /// <summary>
        /// Holds the event connection made in CreateSink; DetachSink ends the connection through
        /// it. If CreateSink failed, it is still null, and the resulting exception in DetachSink is
        /// caught.
        /// </summary>
        private ConnectionPointCookie cookie;

        /// <summary>
        /// The class id given to AxHost is the same one named in the Clsid attribute.
        /// </summary>
        public AxEFIVue3D()
            : base("60fafd53-5c0f-431e-a214-4f622423b4e7")
        {
        }

        /// <summary>
        /// Raised only through the internal RaiseOn methods. With no handler attached, the
        /// null-conditional call does nothing, so unhandled native events are dropped.
        /// </summary>
        public event _IEFIVue3DEvents_MouseDownEventHandler MouseDownEvent;
        public event _IEFIVue3DEvents_MouseMoveEventHandler MouseMoveEvent;
        public event _IEFIVue3DEvents_MouseSelectionEventHandler MouseSelection;
        public event _IEFIVue3DEvents_MouseOnEventHandler MouseOn;
        public event _IEFIVue3DEvents_MouseUpEventHandler MouseUpEvent;
        public event _IEFIVue3DEvents_WindowSelectionEventHandler WindowSelectionEvent;

        protected override void CreateSink()
        {
            try
            {
                eventMulticaster = new AxEFIVue3DEventMulticaster(this);
                // Connects the multicaster to the native control's connection point for the event
                // interface. If this throws, the catch leaves the control without a sink, and no
                // native events reach these events.
                cookie = new ConnectionPointCookie(this.ocx, eventMulticaster, typeof(CalroRix._IEFIVue3DEvents));
            }
            catch (System.Exception)
            {
            }
        }

        protected override void DetachSink()
        {
            try
            {
                cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }

        protected override void AttachInterfaces()
        {
            try
            {
                // A failed cast or GetOcx call is caught, and ocx keeps its earlier value.
                ocx = (CalroRix.IEFIVue3D)this.GetOcx();
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// The sender is passed through unchanged; the multicaster always passes this control.
        /// </summary>
        internal void RaiseOnMouseDownEvent(object sender, _IEFIVue3DEvents_MouseDownEvent e) { MouseDownEvent?.Invoke(sender, e); }
        internal void RaiseOnMouseMoveEvent(object sender, _IEFIVue3DEvents_MouseMoveEvent e) { MouseMoveEvent?.Invoke(sender, e); }
        internal void RaiseOnMouseSelection(object sender, _IEFIVue3DEvents_MouseSelectionEvent e) { MouseSelection?.Invoke(sender, e); }
        internal void RaiseOnMouseOn(object sender, _IEFIVue3DEvents_MouseOnEvent e) { MouseOn?.Invoke(sender, e); }
        internal void RaiseOnMouseUpEvent(object sender, _IEFIVue3DEvents_MouseUpEvent e) { MouseUpEvent?.Invoke(sender, e); }
        internal void RaiseOnWindowSelectionEvent(object sender, _IEFIVue3DEvents_WindowSelectionEvent e) { WindowSelectionEvent?.Invoke(sender, e); }
    }
}
