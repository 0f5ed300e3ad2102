// Types of the CalroRix type library that the generated sources use but do not hold: the coclass
// interfaces (default interface + events, created through their class), the event interfaces that
// the coclasses and event providers implement, and the other halves of those partial classes.
namespace CalroRix
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because of the CoClass attribute, new EFIVue3D() compiles to creating an EFIVue3DClass. The
    /// returned reference exposes both the IEFIVue3D members and the six events of
    /// _IEFIVue3DEvents_Event, so callers can call methods and subscribe through one variable.
    /// </summary>
    [ComImport, Guid("7EE5FC05-CA81-4AE9-A0E6-13E5BB632DE3"), CoClass(typeof(EFIVue3DClass))] public interface EFIVue3D : IEFIVue3D, _IEFIVue3DEvents_Event { }
    /// <summary>
    /// Same shape as EFIVue3D, but it brings in the 2D event interface with its eleven events.
    /// </summary>
    [ComImport, Guid("5A88B80E-9328-4285-BDF5-7270A37BD612"), CoClass(typeof(EFIVue2DClass))] public interface EFIVue2D : IEFIVue2D, _IEFIVue2DEvents_Event { }
    /// <summary>
    /// The GL coclass interfaces here extend only their I-interface and no event interface, so
    /// objects created through them expose no events.
    /// </summary>
    [ComImport, Guid("2230FEB8-EF83-4999-9FA1-D96CBDC01B3A"), CoClass(typeof(EFI2DGLBitmapContextClass))] public interface EFI2DGLBitmapContext : IEFI2DGLBitmapContext { }
    [ComImport, Guid("F3037FE0-DB57-45B4-B5C2-A33F8E820EBD"), CoClass(typeof(EFI3DGLBitmapContextClass))] public interface EFI3DGLBitmapContext : IEFI3DGLBitmapContext { }
    [ComImport, Guid("E5EAD2D8-B070-4660-859D-715F67AA46F8"), CoClass(typeof(EFIGLBitmapClass))] public interface EFIGLBitmap : IEFIGLBitmap { }
    [ComImport, Guid("6BCF185C-242D-4CBC-8C91-01778664F05D"), CoClass(typeof(EFIGLCoteClass))] public interface EFIGLCote : IEFIGLCote { }
    [ComImport, Guid("A489FD29-EBC2-46F9-BD08-017D17F26ECD"), CoClass(typeof(EFIGLTexteClass))] public interface EFIGLTexte : IEFIGLTexte { }
    [ComImport, Guid("B0922502-BFFB-4B45-B9D1-C4B33F68299F"), CoClass(typeof(EFIGLTriangleClass))] public interface EFIGLTriangle : IEFIGLTriangle { }

    /// <summary>
    /// ComEventInterface names the source interface and the provider class. When code subscribes
    /// through this interface on a COM object, the runtime creates an
    /// _IEFIVue2DEvents_EventProvider for that object and routes the add and remove calls to it.
    /// ComVisible(false) and FHidden keep this interface out of COM exports and type browsers.
    /// </summary>
    [ComEventInterface(typeof(_IEFIVue2DEvents), typeof(_IEFIVue2DEvents_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _IEFIVue2DEvents_Event
    {
        /// <summary>
        /// Each event declared here needs a matching explicit implementation in
        /// _IEFIVue2DEvents_EventProvider. Adding or removing one here without the other stops that
        /// class from compiling.
        /// </summary>
        event _IEFIVue2DEvents_MouseDownEventHandler MouseDown;
        event _IEFIVue2DEvents_PlusProcheEventHandler PlusProche;
        event _IEFIVue2DEvents_MouseMoveEventHandler MouseMove;
        event _IEFIVue2DEvents_MouseUpEventHandler MouseUp;
        event _IEFIVue2DEvents_MouseSelectionEventHandler MouseSelection;
        event _IEFIVue2DEvents_MouseOnEventHandler MouseOn;
        event _IEFIVue2DEvents_MouseSelectionDblClickEventHandler MouseSelectionDblClick;
        event _IEFIVue2DEvents_MouseLeaveEventHandler MouseLeave;
        event _IEFIVue2DEvents_MouseSelection2EventHandler MouseSelection2;
        event _IEFIVue2DEvents_WindowSelectionEventHandler WindowSelection;
        event _IEFIVue2DEvents_MouseOn2EventHandler MouseOn2;
    }

    /// <summary>
    /// The 3D events reuse names from the 2D set but have their own delegate types. A delegate
    /// instance of a 2D handler type therefore cannot be added to the 3D event of the same name.
    /// </summary>
    [ComEventInterface(typeof(_IEFIVue3DEvents), typeof(_IEFIVue3DEvents_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _IEFIVue3DEvents_Event
    {
        event _IEFIVue3DEvents_MouseDownEventHandler MouseDown;
        event _IEFIVue3DEvents_MouseMoveEventHandler MouseMove;
        event _IEFIVue3DEvents_MouseSelectionEventHandler MouseSelection;
        event _IEFIVue3DEvents_MouseOnEventHandler MouseOn;
        event _IEFIVue3DEvents_MouseUpEventHandler MouseUp;
        event _IEFIVue3DEvents_WindowSelectionEventHandler WindowSelection;
    }

    public partial class EFIVue2DClass
    {
        /// <summary>
        /// The runtime supplies the body of every extern accessor and event in this class and
        /// forwards each call to the COM object.
        /// </summary>
        [DispId(13)] public virtual extern int Mode { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(20)] public virtual extern bool LineAntialiasing { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(21)] public virtual extern bool PointAntialiasing { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(22)] public virtual extern bool MultiSampleAntialiasing { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// hWnd has only a getter, so managed code can read the window handle as an int but never
        /// assign it.
        /// </summary>
        [DispId(23)] public virtual extern int hWnd { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        [DispId(26)] public virtual extern bool DrawCursor { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(30)] public virtual extern bool GrilleVisible { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(32)] public virtual extern double PickSize { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(33)] public virtual extern bool MiddleButtonActive { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(34)] public virtual extern bool SelectSuperpose { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        // Explicit: the class also has the WindowSelection event.
        [DispId(35)] extern bool IEFIVue2D.WindowSelection { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// PixelSize has a getter only, so managed code can read it but not assign it, unlike
        /// PickSize above.
        /// </summary>
        [DispId(36)] public virtual extern double PixelSize { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        /// <summary>
        /// The eleven event names and delegate types here match _IEFIVue2DEvents_Event one for one.
        /// </summary>
        public virtual extern event _IEFIVue2DEvents_MouseDownEventHandler MouseDown;
        public virtual extern event _IEFIVue2DEvents_PlusProcheEventHandler PlusProche;
        public virtual extern event _IEFIVue2DEvents_MouseMoveEventHandler MouseMove;
        public virtual extern event _IEFIVue2DEvents_MouseUpEventHandler MouseUp;
        public virtual extern event _IEFIVue2DEvents_MouseSelectionEventHandler MouseSelection;
        public virtual extern event _IEFIVue2DEvents_MouseOnEventHandler MouseOn;
        public virtual extern event _IEFIVue2DEvents_MouseSelectionDblClickEventHandler MouseSelectionDblClick;
        public virtual extern event _IEFIVue2DEvents_MouseLeaveEventHandler MouseLeave;
        public virtual extern event _IEFIVue2DEvents_MouseSelection2EventHandler MouseSelection2;
        public virtual extern event _IEFIVue2DEvents_WindowSelectionEventHandler WindowSelection;
        public virtual extern event _IEFIVue2DEvents_MouseOn2EventHandler MouseOn2;
    }

    public partial class EFIVue3DClass
    {
        /// <summary>
        /// There are six events, one for each member of _IEFIVue3DEvents_Event, and the runtime
        /// supplies their add and remove bodies.
        /// </summary>
        public virtual extern event _IEFIVue3DEvents_MouseDownEventHandler MouseDown;
        public virtual extern event _IEFIVue3DEvents_MouseMoveEventHandler MouseMove;
        public virtual extern event _IEFIVue3DEvents_MouseSelectionEventHandler MouseSelection;
        public virtual extern event _IEFIVue3DEvents_MouseOnEventHandler MouseOn;
        public virtual extern event _IEFIVue3DEvents_MouseUpEventHandler MouseUp;
        public virtual extern event _IEFIVue3DEvents_WindowSelectionEventHandler WindowSelection;
    }

    internal sealed partial class _IEFIVue2DEvents_EventProvider
    {
        /// <summary>
        /// Each explicit event forwards += and -= to the public add_ or remove_ method of the same
        /// name. The subscription bookkeeping therefore lives in those methods and in the fields
        /// they share.
        /// </summary>
        event _IEFIVue2DEvents_MouseDownEventHandler _IEFIVue2DEvents_Event.MouseDown { add { add_MouseDown(value); } remove { remove_MouseDown(value); } }
        event _IEFIVue2DEvents_PlusProcheEventHandler _IEFIVue2DEvents_Event.PlusProche { add { add_PlusProche(value); } remove { remove_PlusProche(value); } }
        event _IEFIVue2DEvents_MouseMoveEventHandler _IEFIVue2DEvents_Event.MouseMove { add { add_MouseMove(value); } remove { remove_MouseMove(value); } }
        event _IEFIVue2DEvents_MouseUpEventHandler _IEFIVue2DEvents_Event.MouseUp { add { add_MouseUp(value); } remove { remove_MouseUp(value); } }
        event _IEFIVue2DEvents_MouseSelectionEventHandler _IEFIVue2DEvents_Event.MouseSelection { add { add_MouseSelection(value); } remove { remove_MouseSelection(value); } }
        event _IEFIVue2DEvents_MouseOnEventHandler _IEFIVue2DEvents_Event.MouseOn { add { add_MouseOn(value); } remove { remove_MouseOn(value); } }
        event _IEFIVue2DEvents_MouseSelectionDblClickEventHandler _IEFIVue2DEvents_Event.MouseSelectionDblClick { add { add_MouseSelectionDblClick(value); } remove { remove_MouseSelectionDblClick(value); } }
        event _IEFIVue2DEvents_MouseLeaveEventHandler _IEFIVue2DEvents_Event.MouseLeave { add { add_MouseLeave(value); } remove { remove_MouseLeave(value); } }
        event _IEFIVue2DEvents_MouseSelection2EventHandler _IEFIVue2DEvents_Event.MouseSelection2 { add { add_MouseSelection2(value); } remove { remove_MouseSelection2(value); } }
        event _IEFIVue2DEvents_WindowSelectionEventHandler _IEFIVue2DEvents_Event.WindowSelection { add { add_WindowSelection(value); } remove { remove_WindowSelection(value); } }
        event _IEFIVue2DEvents_MouseOn2EventHandler _IEFIVue2DEvents_Event.MouseOn2 { add { add_MouseOn2(value); } remove { remove_MouseOn2(value); } }

        // The other half of Dispose: unadvises every sink still connected and releases the
        // connection point.
        private void Cleanup()
        {
            // The lock is taken on the provider itself, so cleanup cannot interleave with another
            // caller holding the same monitor.
            lock (this)
            {
                // A null connection point means nothing is subscribed, either before the first add
                // or after an earlier cleanup. A second Dispose therefore returns here without
                // doing any work.
                if (m_ConnectionPoint == null) return;
                // Each helper's stored cookie is the handle Advise returned for it. If one
                // Unadvise throws, the exception leaves the lock, and the remaining helpers and
                // the connection point stay as they were.
                foreach (_IEFIVue2DEvents_SinkHelper helper in m_aEventSinkHelpers) m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // ReleaseComObject accepts only runtime-wrapped COM objects, so the IsComObject
                // check skips the release when the connection point is a managed implementation.
                if (Marshal.IsComObject(m_ConnectionPoint)) Marshal.ReleaseComObject(m_ConnectionPoint);
                // Resetting both fields makes the next add start again from Init, and makes any
                // later cleanup return at the null check.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class _IEFIVue3DEvents_EventProvider
    {
        /// <summary>
        /// The forwarding works as in the 2D provider. The add_ and remove_ methods called here
        /// lock the same object that Cleanup below locks.
        /// </summary>
        event _IEFIVue3DEvents_MouseDownEventHandler _IEFIVue3DEvents_Event.MouseDown { add { add_MouseDown(value); } remove { remove_MouseDown(value); } }
        event _IEFIVue3DEvents_MouseMoveEventHandler _IEFIVue3DEvents_Event.MouseMove { add { add_MouseMove(value); } remove { remove_MouseMove(value); } }
        event _IEFIVue3DEvents_MouseSelectionEventHandler _IEFIVue3DEvents_Event.MouseSelection { add { add_MouseSelection(value); } remove { remove_MouseSelection(value); } }
        event _IEFIVue3DEvents_MouseOnEventHandler _IEFIVue3DEvents_Event.MouseOn { add { add_MouseOn(value); } remove { remove_MouseOn(value); } }
        event _IEFIVue3DEvents_MouseUpEventHandler _IEFIVue3DEvents_Event.MouseUp { add { add_MouseUp(value); } remove { remove_MouseUp(value); } }
        event _IEFIVue3DEvents_WindowSelectionEventHandler _IEFIVue3DEvents_Event.WindowSelection { add { add_WindowSelection(value); } remove { remove_WindowSelection(value); } }

        // The other half of Dispose: unadvises every sink still connected and releases the
        // connection point.
        private void Cleanup()
        {
            // This lock serialises Dispose with the add_ and remove_ methods, which lock the same
            // object, so no subscription can be half made while the list is walked.
            lock (this)
            {
                if (m_ConnectionPoint == null) return;
                // For example, after add_MouseDown and add_MouseMove with no removals, the list
                // holds two helpers with separate cookies. Both are unadvised here even though
                // neither remove method was called.
                foreach (_IEFIVue3DEvents_SinkHelper helper in m_aEventSinkHelpers) m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                if (Marshal.IsComObject(m_ConnectionPoint)) Marshal.ReleaseComObject(m_ConnectionPoint);
                // Once this field is null, a later add_ call runs Init and looks up the connection
                // point again through the weak reference.
                m_ConnectionPoint = null;
                // Setting the list to null rather than leaving it empty also makes every remove_
                // method return without work, since each tests this field first.
                m_aEventSinkHelpers = null;
            }
        }
    }
}
