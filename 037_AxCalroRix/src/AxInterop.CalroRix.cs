/*
 * Hosts a COM ActiveX control, named by a fixed class ID, as a Windows Forms control that can be
 * placed on forms and in the designer. AxHost creates the COM object, then AttachInterfaces casts
 * it to IEFIVue2D and stores it in ocx. Every property and method here forwards to ocx and throws
 * InvalidActiveXStateException while ocx is still null. CreateSink connects an
 * AxEFIVue2DEventMulticaster to the control's _IEFIVue2DEvents connection point, and the internal
 * RaiseOn methods hand each incoming event to the .NET handlers stored in private delegate fields.
 * The event accessors update those fields with a lock-free compare-and-swap loop, so subscribing
 * from several threads loses no handler.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.ComponentModel;

#pragma warning disable 1591

namespace AxCalroRix
{
    /// <summary>
    /// The class ID in the Clsid attribute and the string passed to the base constructor name the
    /// same COM class, so changing one means changing both. DefaultEvent makes a designer
    /// double-click generate a MouseDownEvent handler, and DesignTimeVisible lets the control show
    /// on the design surface.
    /// </summary>
    [DesignTimeVisibleAttribute(true)]
    [DefaultEvent("MouseDownEvent")]
    [ClsidAttribute("{a603c9d1-ab21-4caa-8663-547eca993436}")]
    public class AxEFIVue2D : System.Windows.Forms.AxHost
    {
        //Conversions Ocx / ActiveX
        private CalroRix.IEFIVue2D ocx = null;
        /// <summary>
        /// Created in CreateSink and passed to the connection point as the sink object that
        /// receives the control's events. The field keeps it referenced for as long as the
        /// connection lasts.
        /// </summary>
        private AxEFIVue2DEventMulticaster eventMulticaster;
        /// <summary>
        /// Holds the connection made in CreateSink so that DetachSink can undo it. It is not
        /// assigned if the connection throws, and in that case it keeps its previous value, null at
        /// first.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// Gives AxHost only the class ID, which it uses to create the COM object later. ocx stays
        /// null until AttachInterfaces has run, so calling any member straight after construction
        /// throws InvalidActiveXStateException.
        /// </summary>
        public AxEFIVue2D()
            : base("a603c9d1-ab21-4caa-8663-547eca993436")
        {
        }

        #region Properties

        /// <summary>
        /// Hidden serialization stops the designer from writing this value into generated
        /// initialization code. Such code could run before the ActiveX control exists, and then
        /// this getter or setter would throw.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(13)]
        public virtual int Mode
        {
            // The value is read from the control on every call; this wrapper caches nothing, so it
            // always reflects the control's current state.
            get
            {
                if (this.ocx == null)
                {
                    // The exception records the member name and that a property get was attempted.
                    // Its message therefore says which member was used before the control was
                    // ready.
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Mode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The int comes back from the COM interface unchanged; this wrapper does no range
                // checking.
                return ocx.Mode;
            }
            set
            {
                if (this.ocx == null)
                {
                    // The set path reports PropertySet rather than PropertyGet, so a failed write
                    // can be told apart from a failed read.
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Mode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The new value goes straight to the control and takes effect without any further
                // call from here.
                ocx.Mode = value;
            }
        }

        /// <summary>
        /// DispId 20 is the dispatch ID of this property on the COM interface. The attribute ties
        /// the .NET property to that COM member.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(20)]
        public virtual bool LineAntialiasing
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LineAntialiasing", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The bool is converted from the COM value by the interop layer.
                return ocx.LineAntialiasing;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LineAntialiasing", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Whether a change is drawn at once or needs Repaint depends on the control.
                ocx.LineAntialiasing = value;
            }
        }

        /// <summary>
        /// Same guard-then-forward shape as LineAntialiasing, with its own dispatch ID of 21.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(21)]
        public virtual bool PointAntialiasing
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PointAntialiasing", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.PointAntialiasing;
            }
            set
            {
                // The name passed to the exception must match the property name, because it is the
                // only hint the caller gets about which member failed.
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PointAntialiasing", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.PointAntialiasing = value;
            }
        }

        /// <summary>
        /// Dispatch ID 22 on the COM interface.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(22)]
        public virtual bool MultiSampleAntialiasing
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MultiSampleAntialiasing", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.MultiSampleAntialiasing;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MultiSampleAntialiasing", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded unchanged to the control.
                ocx.MultiSampleAntialiasing = value;
            }
        }

        /// <summary>
        /// Browsable(false) hides this value from the property grid, and it has no setter, so the
        /// control alone decides it. ComAliasName records that the COM type is a 32-bit int.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [ComAliasName("System.Int32")]
        [DispId(23)]
        public virtual int hWnd
        {
            // Reading it before the control exists throws like every other member, because there
            // is no window handle to report yet.
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("hWnd", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returns the int the control reports for this member. It is separate from the
                // Handle property that AxHost inherits.
                return ocx.hWnd;
            }
        }

        /// <summary>
        /// Dispatch ID 26.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(26)]
        public virtual bool DrawCursor
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawCursor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.DrawCursor;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawCursor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded unchanged to the control.
                ocx.DrawCursor = value;
            }
        }

        /// <summary>
        /// Dispatch ID 30. The grid's spacing and colour are set through setGrille and
        /// setGrilleColor, not through this flag.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(30)]
        public virtual bool GrilleVisible
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GrilleVisible", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.GrilleVisible;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GrilleVisible", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded unchanged to the control.
                ocx.GrilleVisible = value;
            }
        }

        /// <summary>
        /// A double on the COM side, passed through with no scaling or clamping here.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(32)]
        public virtual Double PickSize
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PickSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.PickSize;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PickSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Any value, including zero or a negative one, reaches the control unchecked.
                ocx.PickSize = value;
            }
        }

        /// <summary>
        /// Dispatch ID 33.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(33)]
        public virtual bool MiddleButtonActive
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MiddleButtonActive", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.MiddleButtonActive;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MiddleButtonActive", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded unchanged to the control.
                ocx.MiddleButtonActive = value;
            }
        }

        /// <summary>
        /// Dispatch ID 34.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(34)]
        public virtual bool SelectSuperpose
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SelectSuperpose", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.SelectSuperpose;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SelectSuperpose", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded unchanged to the control.
                ocx.SelectSuperpose = value;
            }
        }

        /// <summary>
        /// Dispatch ID 35. The class also has a WindowSelectionEvent event, which is a separate
        /// member with a different name.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(35)]
        public virtual bool WindowSelection
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WindowSelection", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.WindowSelection;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WindowSelection", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded unchanged to the control.
                ocx.WindowSelection = value;
            }
        }

        /// <summary>
        /// Read-only: the control computes it, and there is no setter to override it.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(36)]
        public virtual Double PixelSize
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PixelSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The double comes straight from the control.
                return ocx.PixelSize;
            }
        }

        #endregion

        #region Evénements

        /// <summary>
        /// Backing delegate for MouseDownEvent. It is null when nobody has subscribed, and it holds
        /// a multicast delegate once there are one or more handlers.
        /// </summary>
        private _IEFIVue2DEvents_MouseDownEventHandler _IEFIVue2DEvents_MouseDownEventEvent;

        /// <summary>
        /// The explicit add and remove accessors below let the class control how this field is
        /// updated.
        /// </summary>
        public event _IEFIVue2DEvents_MouseDownEventHandler MouseDownEvent
        {
            add
            {
                // Takes a snapshot of the current handler list. The loop below keeps retrying
                // until the field is swapped from exactly that snapshot.
                _IEFIVue2DEvents_MouseDownEventHandler handler = _IEFIVue2DEvents_MouseDownEventEvent;
                _IEFIVue2DEvents_MouseDownEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    // Combine builds a new delegate and leaves prevHandler unchanged. When
                    // prevHandler is null, the result is just value.
                    _IEFIVue2DEvents_MouseDownEventHandler newHandler = (_IEFIVue2DEvents_MouseDownEventHandler)System.Delegate.Combine(prevHandler, value);
                    // CompareExchange writes newHandler only if the field still equals
                    // prevHandler, and it returns the value it found. Example: the field holds A
                    // and this thread builds A+B, but another thread has meanwhile stored A+C. The
                    // call returns A+C and writes nothing, so the loop runs again and combines A+C
                    // with B.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseDownEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                // Removal uses the same snapshot-and-swap loop as add.
                _IEFIVue2DEvents_MouseDownEventHandler handler = _IEFIVue2DEvents_MouseDownEventEvent;
                _IEFIVue2DEvents_MouseDownEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    // Remove takes off the last occurrence of value. If value was never added,
                    // prevHandler comes back unchanged and the swap succeeds without any effect.
                    // Removing the only handler leaves null.
                    _IEFIVue2DEvents_MouseDownEventHandler newHandler = (_IEFIVue2DEvents_MouseDownEventHandler)System.Delegate.Remove(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseDownEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Backing delegate for the PlusProche event.
        /// </summary>
        private _IEFIVue2DEvents_PlusProcheEventHandler _IEFIVue2DEvents_PlusProcheEvent;

        /// <summary>
        /// Same lock-free add and remove pattern as MouseDownEvent, applied to its own field.
        /// </summary>
        public event _IEFIVue2DEvents_PlusProcheEventHandler PlusProche
        {
            add
            {
                _IEFIVue2DEvents_PlusProcheEventHandler handler = _IEFIVue2DEvents_PlusProcheEvent;
                _IEFIVue2DEvents_PlusProcheEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_PlusProcheEventHandler newHandler = (_IEFIVue2DEvents_PlusProcheEventHandler)System.Delegate.Combine(prevHandler, value);
                    // The loop ends when CompareExchange returns the snapshot it was given, which
                    // means this thread's write went in.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_PlusProcheEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                _IEFIVue2DEvents_PlusProcheEventHandler handler = _IEFIVue2DEvents_PlusProcheEvent;
                _IEFIVue2DEvents_PlusProcheEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_PlusProcheEventHandler newHandler = (_IEFIVue2DEvents_PlusProcheEventHandler)System.Delegate.Remove(prevHandler, value);
                    // A lost race is retried against the latest list, so a removal is never undone
                    // by another thread's concurrent add.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_PlusProcheEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Backing delegate for MouseMoveEvent.
        /// </summary>
        private _IEFIVue2DEvents_MouseMoveEventHandler _IEFIVue2DEvents_MouseMoveEventEvent;

        /// <summary>
        /// Same compare-and-swap accessors as the other events.
        /// </summary>
        public event _IEFIVue2DEvents_MouseMoveEventHandler MouseMoveEvent
        {
            add
            {
                _IEFIVue2DEvents_MouseMoveEventHandler handler = _IEFIVue2DEvents_MouseMoveEventEvent;
                _IEFIVue2DEvents_MouseMoveEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseMoveEventHandler newHandler = (_IEFIVue2DEvents_MouseMoveEventHandler)System.Delegate.Combine(prevHandler, value);
                    // The swap is atomic, so readers see either the old list or the new one and
                    // never a partial one.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseMoveEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                _IEFIVue2DEvents_MouseMoveEventHandler handler = _IEFIVue2DEvents_MouseMoveEventEvent;
                _IEFIVue2DEvents_MouseMoveEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseMoveEventHandler newHandler = (_IEFIVue2DEvents_MouseMoveEventHandler)System.Delegate.Remove(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseMoveEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Backing delegate for MouseUpEvent.
        /// </summary>
        private _IEFIVue2DEvents_MouseUpEventHandler _IEFIVue2DEvents_MouseUpEventEvent;

        public event _IEFIVue2DEvents_MouseUpEventHandler MouseUpEvent
        {
            add
            {
                _IEFIVue2DEvents_MouseUpEventHandler handler = _IEFIVue2DEvents_MouseUpEventEvent;
                _IEFIVue2DEvents_MouseUpEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseUpEventHandler newHandler = (_IEFIVue2DEvents_MouseUpEventHandler)System.Delegate.Combine(prevHandler, value);
                    // The field is passed by ref so that CompareExchange can compare and replace
                    // it in one step.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseUpEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                _IEFIVue2DEvents_MouseUpEventHandler handler = _IEFIVue2DEvents_MouseUpEventEvent;
                _IEFIVue2DEvents_MouseUpEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseUpEventHandler newHandler = (_IEFIVue2DEvents_MouseUpEventHandler)System.Delegate.Remove(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseUpEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Backing delegate for MouseSelection.
        /// </summary>
        private _IEFIVue2DEvents_MouseSelectionEventHandler _IEFIVue2DEvents_MouseSelectionEvent;

        public event _IEFIVue2DEvents_MouseSelectionEventHandler MouseSelection
        {
            add
            {
                _IEFIVue2DEvents_MouseSelectionEventHandler handler = _IEFIVue2DEvents_MouseSelectionEvent;
                _IEFIVue2DEvents_MouseSelectionEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseSelectionEventHandler newHandler = (_IEFIVue2DEvents_MouseSelectionEventHandler)System.Delegate.Combine(prevHandler, value);
                    // Retries only when another thread changed the field between the read and the
                    // swap.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseSelectionEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                _IEFIVue2DEvents_MouseSelectionEventHandler handler = _IEFIVue2DEvents_MouseSelectionEvent;
                _IEFIVue2DEvents_MouseSelectionEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseSelectionEventHandler newHandler = (_IEFIVue2DEvents_MouseSelectionEventHandler)System.Delegate.Remove(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseSelectionEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Backing delegate for MouseOn.
        /// </summary>
        private _IEFIVue2DEvents_MouseOnEventHandler _IEFIVue2DEvents_MouseOnEvent;

        public event _IEFIVue2DEvents_MouseOnEventHandler MouseOn
        {
            add
            {
                _IEFIVue2DEvents_MouseOnEventHandler handler = _IEFIVue2DEvents_MouseOnEvent;
                _IEFIVue2DEvents_MouseOnEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseOnEventHandler newHandler = (_IEFIVue2DEvents_MouseOnEventHandler)System.Delegate.Combine(prevHandler, value);
                    // Same atomic swap as the other add accessors.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseOnEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                _IEFIVue2DEvents_MouseOnEventHandler handler = _IEFIVue2DEvents_MouseOnEvent;
                _IEFIVue2DEvents_MouseOnEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseOnEventHandler newHandler = (_IEFIVue2DEvents_MouseOnEventHandler)System.Delegate.Remove(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseOnEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Backing delegate for MouseSelectionDblClick.
        /// </summary>
        private _IEFIVue2DEvents_MouseSelectionDblClickEventHandler _IEFIVue2DEvents_MouseSelectionDblClickEvent;

        public event _IEFIVue2DEvents_MouseSelectionDblClickEventHandler MouseSelectionDblClick
        {
            add
            {
                _IEFIVue2DEvents_MouseSelectionDblClickEventHandler handler = _IEFIVue2DEvents_MouseSelectionDblClickEvent;
                _IEFIVue2DEvents_MouseSelectionDblClickEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseSelectionDblClickEventHandler newHandler = (_IEFIVue2DEvents_MouseSelectionDblClickEventHandler)System.Delegate.Combine(prevHandler, value);
                    // Adding the same handler twice stores it twice, so it then runs twice per
                    // event.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseSelectionDblClickEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                _IEFIVue2DEvents_MouseSelectionDblClickEventHandler handler = _IEFIVue2DEvents_MouseSelectionDblClickEvent;
                _IEFIVue2DEvents_MouseSelectionDblClickEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    // One Remove call takes off one copy, so a handler added twice must be removed
                    // twice.
                    _IEFIVue2DEvents_MouseSelectionDblClickEventHandler newHandler = (_IEFIVue2DEvents_MouseSelectionDblClickEventHandler)System.Delegate.Remove(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseSelectionDblClickEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Unlike the others, this event uses the plain EventHandler type, so subscribers receive
        /// EventArgs with no event-specific data.
        /// </summary>
        private EventHandler CalroRix__IEFIVue2DEvents_MouseLeaveEventEvent;

        /// <summary>
        /// Named MouseLeaveEvent, which keeps it apart from the MouseLeave event that Control
        /// already has.
        /// </summary>
        public event EventHandler MouseLeaveEvent
        {
            add
            {
                EventHandler handler = CalroRix__IEFIVue2DEvents_MouseLeaveEventEvent;
                EventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    EventHandler newHandler = (EventHandler)System.Delegate.Combine(prevHandler, value);
                    // Same compare-and-swap loop, on the EventHandler field.
                    handler = System.Threading.Interlocked.CompareExchange(ref CalroRix__IEFIVue2DEvents_MouseLeaveEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                EventHandler handler = CalroRix__IEFIVue2DEvents_MouseLeaveEventEvent;
                EventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    EventHandler newHandler = (EventHandler)System.Delegate.Remove(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref CalroRix__IEFIVue2DEvents_MouseLeaveEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Backing delegate for MouseSelection2.
        /// </summary>
        private _IEFIVue2DEvents_MouseSelection2EventHandler _IEFIVue2DEvents_MouseSelection2Event;

        public event _IEFIVue2DEvents_MouseSelection2EventHandler MouseSelection2
        {
            add
            {
                _IEFIVue2DEvents_MouseSelection2EventHandler handler = _IEFIVue2DEvents_MouseSelection2Event;
                _IEFIVue2DEvents_MouseSelection2EventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseSelection2EventHandler newHandler = (_IEFIVue2DEvents_MouseSelection2EventHandler)System.Delegate.Combine(prevHandler, value);
                    // Same atomic add as the other events.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseSelection2Event, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                _IEFIVue2DEvents_MouseSelection2EventHandler handler = _IEFIVue2DEvents_MouseSelection2Event;
                _IEFIVue2DEvents_MouseSelection2EventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseSelection2EventHandler newHandler = (_IEFIVue2DEvents_MouseSelection2EventHandler)System.Delegate.Remove(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseSelection2Event, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Backing delegate for WindowSelectionEvent. It is separate from the WindowSelection bool
        /// property.
        /// </summary>
        private _IEFIVue2DEvents_WindowSelectionEventHandler _IEFIVue2DEvents_WindowSelectionEventEvent;

        public event _IEFIVue2DEvents_WindowSelectionEventHandler WindowSelectionEvent
        {
            add
            {
                _IEFIVue2DEvents_WindowSelectionEventHandler handler = _IEFIVue2DEvents_WindowSelectionEventEvent;
                _IEFIVue2DEvents_WindowSelectionEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_WindowSelectionEventHandler newHandler = (_IEFIVue2DEvents_WindowSelectionEventHandler)System.Delegate.Combine(prevHandler, value);
                    // Same atomic add as the other events.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_WindowSelectionEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                _IEFIVue2DEvents_WindowSelectionEventHandler handler = _IEFIVue2DEvents_WindowSelectionEventEvent;
                _IEFIVue2DEvents_WindowSelectionEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_WindowSelectionEventHandler newHandler = (_IEFIVue2DEvents_WindowSelectionEventHandler)System.Delegate.Remove(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_WindowSelectionEventEvent, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }

        /// <summary>
        /// Backing delegate for MouseOn2.
        /// </summary>
        private _IEFIVue2DEvents_MouseOn2EventHandler _IEFIVue2DEvents_MouseOn2Event;

        public event _IEFIVue2DEvents_MouseOn2EventHandler MouseOn2
        {
            add
            {
                _IEFIVue2DEvents_MouseOn2EventHandler handler = _IEFIVue2DEvents_MouseOn2Event;
                _IEFIVue2DEvents_MouseOn2EventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseOn2EventHandler newHandler = (_IEFIVue2DEvents_MouseOn2EventHandler)System.Delegate.Combine(prevHandler, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseOn2Event, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
            remove
            {
                _IEFIVue2DEvents_MouseOn2EventHandler handler = _IEFIVue2DEvents_MouseOn2Event;
                _IEFIVue2DEvents_MouseOn2EventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IEFIVue2DEvents_MouseOn2EventHandler newHandler = (_IEFIVue2DEvents_MouseOn2EventHandler)System.Delegate.Remove(prevHandler, value);
                    // Same atomic removal as the other events.
                    handler = System.Threading.Interlocked.CompareExchange(ref _IEFIVue2DEvents_MouseOn2Event, newHandler, prevHandler);
                }
                while (handler != prevHandler);
            }
        }
        #endregion

        #region Methodes

        /// <summary>
        /// Both arguments go to the control exactly as given. This wrapper checks neither the
        /// object's type nor the mode value.
        /// </summary>
        public virtual void Add(System.Object newTrace, int drawing_mode)
        {
            if (this.ocx == null)
            {
                // Methods report MethodInvoke as the access kind, unlike the property guards.
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Add", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.Add(newTrace, drawing_mode);
        }

        /// <summary>
        /// A call with no arguments that is forwarded as it is.
        /// </summary>
        public virtual void initView()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("initView", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.initView();
        }

        /// <summary>
        /// Passes the object reference through to the control; any check on whether it is present
        /// is left to the control.
        /// </summary>
        public virtual void Remove(object item)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Remove", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.Remove(item);
        }

        /// <summary>
        /// Forwarded to the control.
        /// </summary>
        public virtual void Repaint()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Repaint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.Repaint();
        }

        /// <summary>
        /// Forwarded to the control with no arguments.
        /// </summary>
        public virtual void UpdateParams()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UpdateParams", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.UpdateParams();
        }

        /// <summary>
        /// Three floats go through unchanged; any range they should fall in is not enforced here.
        /// </summary>
        public virtual void setBackground(float r, float g, float b)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("setBackground", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.setBackground(r, g, b);
        }

        /// <summary>
        /// Forwarded to the control.
        /// </summary>
        public virtual void LastView()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LastView", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LastView();
        }

        /// <summary>
        /// Passes the object through untouched.
        /// </summary>
        public virtual void setActiveProfil(System.Object profil)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("setActiveProfil", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.setActiveProfil(profil);
        }

        /// <summary>
        /// Forwarded to the control; nothing is cleared on the .NET side.
        /// </summary>
        public virtual void RemoveAll()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RemoveAll", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RemoveAll();
        }

        /// <summary>
        /// The rectangle is passed as a plain object and surplus as a double; neither is checked.
        /// </summary>
        public virtual void View(object rect, double surplus)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("View", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.View(rect, surplus);
        }

        /// <summary>
        /// Returns whatever count the control reports. The wrapper keeps no count of its own.
        /// </summary>
        public virtual int Count()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Count", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = ocx.Count();
            return retVal;
        }

        /// <summary>
        /// Nineteen arguments go to the control in the same order; the wrapper reorders and
        /// converts none of them, so their order must match the interface exactly.
        /// </summary>
        public virtual void GraphView(double rGraphColor, double gGraphColor, double bGraphColor, string xName, string xUnit, System.Object pictX, double xMin, double xMax, double bigGraduationX, double smallGraduationX, double xScale, string yName, string yUnit, System.Object pictY, double yMin, double yMax, double bigGraduationY, double smallGraduationY, double yScale)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GraphView", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.GraphView(rGraphColor, gGraphColor, bGraphColor, xName, xUnit, pictX, xMin, xMax, bigGraduationX, smallGraduationX, xScale, yName, yUnit, pictY, yMin, yMax, bigGraduationY, smallGraduationY, yScale);
        }

        /// <summary>
        /// Eleven arguments are forwarded in order, and the object-typed ones are passed as they
        /// are.
        /// </summary>
        public virtual void LogLogGraphView(double rGraphColor, double gGraphColor, double bGraphColor, System.Object pictX, double xMin, double xMax, System.Object colGradX, System.Object pictY, double yMin, double yMax, System.Object colGradY)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LogLogGraphView", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LogLogGraphView(rGraphColor, gGraphColor, bGraphColor, pictX, xMin, xMax, colGradX, pictY, yMin, yMax, colGradY);
        }

        /// <summary>
        /// The four bounds go through unchanged. Nothing here checks that a minimum is below its
        /// maximum.
        /// </summary>
        public virtual void ViewRect(double xMin, double xMax, double yMin, double yMax)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ViewRect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.ViewRect(xMin, xMax, yMin, yMax);
        }

        /// <summary>
        /// Passes the selection object through unchanged.
        /// </summary>
        public virtual void AddSelection(Object objSelection)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddSelection", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.AddSelection(objSelection);
        }

        /// <summary>
        /// Forwarded to the control.
        /// </summary>
        public virtual void RemoveAllSelection()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RemoveAllSelection", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RemoveAllSelection();
        }

        /// <summary>
        /// Passes the object reference through to the control.
        /// </summary>
        public virtual void RemoveSelection(object item)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RemoveSelection", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RemoveSelection(item);
        }

        /// <summary>
        /// The out parameters are filled in by the control. If ocx is null, the exception is thrown
        /// before they are set, which C# permits for out parameters.
        /// </summary>
        public virtual void getPixelPoint(double x, double y, out int top, out int left)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("getPixelPoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The coordinates from the control's COM call come back through top and left
            // unchanged.
            ocx.getPixelPoint(x, y, out top, out left);
        }

        /// <summary>
        /// Takes the int pair and gets a double pair back through out parameters, like
        /// getPixelPoint.
        /// </summary>
        public virtual void getPoint(int top, int left, out double x, out double y)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("getPoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.getPoint(top, left, out x, out y);
        }

        /// <summary>
        /// Forwarded to the control.
        /// </summary>
        public virtual void setCursorPos(double x, double y)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("setCursorPos", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.setCursorPos(x, y);
        }

        /// <summary>
        /// Returns the object the control hands back, typed only as object, so callers must cast it
        /// themselves.
        /// </summary>
        public virtual System.Object getVueParams()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("getVueParams", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object retVal = ocx.getVueParams();
            return retVal;
        }

        /// <summary>
        /// Floats forwarded unchanged.
        /// </summary>
        public virtual void setGrilleColor(float r, float g, float b)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("setGrilleColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.setGrilleColor(r, g, b);
        }

        /// <summary>
        /// The two doubles are forwarded unchanged.
        /// </summary>
        public virtual void setGrille(double dX, double dY)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("setGrille", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.setGrille(dX, dY);
        }

        #endregion

        #region Gestion des evenements

        /// <summary>
        /// AxHost calls this to connect events. Any exception is caught and dropped, so the control
        /// still loads if connecting fails, but it then raises none of its events.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                // The multicaster gets this instance so it can reach the internal RaiseOn methods.
                eventMulticaster = new AxEFIVue2DEventMulticaster(this);
                // ConnectionPointCookie advises the multicaster on the _IEFIVue2DEvents connection
                // point of this.ocx. That object must already be set, so AttachInterfaces has to
                // run first.
                cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, eventMulticaster, typeof(CalroRix._IEFIVue2DEvents));
            }
            catch (System.Exception e)
            {
            }
        }

        /// <summary>
        /// AxHost calls this to break the event connection set up in CreateSink.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                // Any exception from Disconnect is caught, so detaching never throws back into
                // AxHost, including when cookie was never assigned.
                cookie.Disconnect();
            }
            catch (System.Exception e)
            {
            }
        }

        /// <summary>
        /// AxHost calls this once the COM object exists, and every guarded member depends on what
        /// it stores.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                // GetOcx returns the underlying COM object, and the cast asks it for IEFIVue2D. If
                // the cast throws, the exception is caught, ocx stays null, and every property and
                // method then throws InvalidActiveXStateException.
                ocx = (CalroRix.IEFIVue2D)this.GetOcx();
            }
            catch (System.Exception e)
            {
            }
        }

        /// <summary>
        /// The RaiseOn methods are internal, so only code in this assembly can fire the events.
        /// Each one calls its stored handlers in the order they were added and passes sender and e
        /// on unchanged. With no subscribers the event is dropped, and an exception from one
        /// handler stops the handlers after it.
        /// </summary>
        internal void RaiseOnMouseDownEvent(object sender, _IEFIVue2DEvents_MouseDownEvent e)
        {
            if (_IEFIVue2DEvents_MouseDownEventEvent != null) _IEFIVue2DEvents_MouseDownEventEvent(sender, e);
        }

        /// <summary>
        /// Fires PlusProche with the event data it receives.
        /// </summary>
        internal void RaiseOnPlusProche(object sender, _IEFIVue2DEvents_PlusProcheEvent e)
        {
            if (_IEFIVue2DEvents_PlusProcheEvent != null) _IEFIVue2DEvents_PlusProcheEvent(sender, e);
        }

        /// <summary>
        /// Fires MouseMoveEvent.
        /// </summary>
        internal void RaiseOnMouseMoveEvent(object sender, _IEFIVue2DEvents_MouseMoveEvent e)
        {
            if (_IEFIVue2DEvents_MouseMoveEventEvent != null) _IEFIVue2DEvents_MouseMoveEventEvent(sender, e);
        }

        /// <summary>
        /// Fires MouseUpEvent.
        /// </summary>
        internal void RaiseOnMouseUpEvent(object sender, _IEFIVue2DEvents_MouseUpEvent e)
        {
            if (_IEFIVue2DEvents_MouseUpEventEvent != null) _IEFIVue2DEvents_MouseUpEventEvent(sender, e);
        }

        /// <summary>
        /// Fires MouseSelection.
        /// </summary>
        internal void RaiseOnMouseSelection(object sender, _IEFIVue2DEvents_MouseSelectionEvent e)
        {
            if (_IEFIVue2DEvents_MouseSelectionEvent != null) _IEFIVue2DEvents_MouseSelectionEvent(sender, e);
        }

        /// <summary>
        /// Fires MouseOn.
        /// </summary>
        internal void RaiseOnMouseOn(object sender, _IEFIVue2DEvents_MouseOnEvent e)
        {
            if (_IEFIVue2DEvents_MouseOnEvent != null) _IEFIVue2DEvents_MouseOnEvent(sender, e);
        }

        /// <summary>
        /// Fires MouseSelectionDblClick.
        /// </summary>
        internal void RaiseOnMouseSelectionDblClick(object sender, _IEFIVue2DEvents_MouseSelectionDblClickEvent e)
        {
            if (_IEFIVue2DEvents_MouseSelectionDblClickEvent != null) _IEFIVue2DEvents_MouseSelectionDblClickEvent(sender, e);
        }

        /// <summary>
        /// Takes plain EventArgs, to match the EventHandler type of MouseLeaveEvent.
        /// </summary>
        internal void RaiseOnMouseLeaveEvent(object sender, EventArgs e)
        {
            if (CalroRix__IEFIVue2DEvents_MouseLeaveEventEvent != null) CalroRix__IEFIVue2DEvents_MouseLeaveEventEvent(sender, e);
        }

        /// <summary>
        /// Fires MouseSelection2.
        /// </summary>
        internal void RaiseOnMouseSelection2(object sender, _IEFIVue2DEvents_MouseSelection2Event e)
        {
            if (_IEFIVue2DEvents_MouseSelection2Event != null) _IEFIVue2DEvents_MouseSelection2Event(sender, e);
        }

        /// <summary>
        /// Fires WindowSelectionEvent, which is separate from the WindowSelection property.
        /// </summary>
        internal void RaiseOnWindowSelectionEvent(object sender, _IEFIVue2DEvents_WindowSelectionEvent e)
        {
            if (_IEFIVue2DEvents_WindowSelectionEventEvent != null) _IEFIVue2DEvents_WindowSelectionEventEvent(sender, e);
        }

        /// <summary>
        /// Fires MouseOn2.
        /// </summary>
        internal void RaiseOnMouseOn2(object sender, _IEFIVue2DEvents_MouseOn2Event e)
        {
            if (_IEFIVue2DEvents_MouseOn2Event != null) _IEFIVue2DEvents_MouseOn2Event(sender, e);
        }

        #endregion
    }
}
