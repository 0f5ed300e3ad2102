/*
 * Connects .NET delegates to the COM connection-point events of two view event interfaces: one
 * passes coordinates as double, the other as int. For the 2D interface, the event provider keeps a
 * weak reference to the source's IConnectionPointContainer. On the first add_ call it looks up the
 * connection point and creates a list of sink helpers. Each add_ call creates a new helper,
 * advises it on that connection point, stores the returned cookie and one handler in it, and
 * appends it to the list; an event raised on a helper is forwarded only if that helper holds the
 * delegate for that event. Each remove_ call unadvises the first helper holding an equal delegate
 * for its event, and releases the connection point when that helper was the last, so the next add_
 * calls Init again. Every add_ and remove_ body runs under a lock on the provider instance.
 */
namespace CalroRix
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// Sink object that the 2D event provider advises on the connection point. It implements the
    /// event interface so the source can call it, and each method forwards to one delegate field
    /// when that field is set. ClassInterface None stops COM from generating a class interface, so
    /// the object is reached only through the implemented interface, and FHidden hides the type in
    /// type-library browsers.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _IEFIVue2DEvents_SinkHelper : _IEFIVue2DEvents
    {
        /// <summary>
        /// The provider sets one of these handler fields per helper; on a helper made by
        /// add_MouseDown only this field is assigned, so every other callback on that helper
        /// returns without doing anything.
        /// </summary>
        public _IEFIVue2DEvents_MouseDownEventHandler m_MouseDownDelegate;
        /// <summary>
        /// Set only by add_PlusProche; the remove_ search tests it for null before comparing, so
        /// helpers for other events are skipped.
        /// </summary>
        public _IEFIVue2DEvents_PlusProcheEventHandler m_PlusProcheDelegate;
        public _IEFIVue2DEvents_MouseMoveEventHandler m_MouseMoveDelegate;
        public _IEFIVue2DEvents_MouseUpEventHandler m_MouseUpDelegate;
        public _IEFIVue2DEvents_MouseSelectionEventHandler m_MouseSelectionDelegate;
        public _IEFIVue2DEvents_MouseOnEventHandler m_MouseOnDelegate;
        public _IEFIVue2DEvents_MouseSelectionDblClickEventHandler m_MouseSelectionDblClickDelegate;
        public _IEFIVue2DEvents_MouseLeaveEventHandler m_MouseLeaveDelegate;
        /// <summary>
        /// MouseSelection2 and MouseOn2 carry the button and coordinates in addition to the object
        /// payload that MouseSelection and MouseOn carry alone.
        /// </summary>
        public _IEFIVue2DEvents_MouseSelection2EventHandler m_MouseSelection2Delegate;
        public _IEFIVue2DEvents_WindowSelectionEventHandler m_WindowSelectionDelegate;
        public _IEFIVue2DEvents_MouseOn2EventHandler m_MouseOn2Delegate;
        /// <summary>
        /// Cookie returned by IConnectionPoint.Advise for this helper; remove_ passes it to
        /// Unadvise so only this helper's connection is detached.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Button and the double coordinates are passed on unchanged. On a helper created for
        /// another event the delegate is null, so the call does nothing.
        /// </summary>
        public void MouseDown(int Button, double x, double y)
        {
            if (this.m_MouseDownDelegate != null)
            {
                this.m_MouseDownDelegate(Button, x, y);
            }
        }

        /// <summary>
        /// The four object arguments are handed to the delegate exactly as received; the helper
        /// neither reads nor converts them.
        /// </summary>
        public void PlusProche(double X, object ValeurRetournee, object Touch, object Row, object Col)
        {
            if (this.m_PlusProcheDelegate != null)
            {
                this.m_PlusProcheDelegate(X, ValeurRetournee, Touch, Row, Col);
            }
        }

        /// <summary>
        /// Unlike MouseDown and MouseUp, this event carries only coordinates and no button value.
        /// </summary>
        public void MouseMove(double x, double y)
        {
            if (this.m_MouseMoveDelegate != null)
            {
                this.m_MouseMoveDelegate(x, y);
            }
        }

        /// <summary>
        /// Mirrors MouseDown: the same button and double coordinate parameters, forwarded only when
        /// add_MouseUp created this helper.
        /// </summary>
        public void MouseUp(int Button, double x, double y)
        {
            if (this.m_MouseUpDelegate != null)
            {
                this.m_MouseUpDelegate(Button, x, y);
            }
        }

        /// <summary>
        /// The selection payload arrives as object and is forwarded as the same reference;
        /// interpreting it is left to the handler.
        /// </summary>
        public void MouseSelection(object oStringCoordForSelection)
        {
            if (this.m_MouseSelectionDelegate != null)
            {
                this.m_MouseSelectionDelegate(oStringCoordForSelection);
            }
        }

        /// <summary>
        /// Forwards the tooltip query object to the handler unchanged; with no handler set the call
        /// returns at once.
        /// </summary>
        public void MouseOn(object objQueryTooltip)
        {
            if (this.m_MouseOnDelegate != null)
            {
                this.m_MouseOnDelegate(objQueryTooltip);
            }
        }

        /// <summary>
        /// Same payload shape as MouseSelection, but routed to the separate double-click delegate,
        /// so each needs its own add_ call.
        /// </summary>
        public void MouseSelectionDblClick(object oStringCoordForSelection)
        {
            if (this.m_MouseSelectionDblClickDelegate != null)
            {
                this.m_MouseSelectionDblClickDelegate(oStringCoordForSelection);
            }
        }

        /// <summary>
        /// Takes no arguments; the handler is invoked with none.
        /// </summary>
        public void MouseLeave()
        {
            if (this.m_MouseLeaveDelegate != null)
            {
                this.m_MouseLeaveDelegate();
            }
        }

        /// <summary>
        /// Combines the button, double coordinates and selection object into a single call to the
        /// handler.
        /// </summary>
        public void MouseSelection2(int Button, double x, double y, object oStringCoordForSelection)
        {
            if (this.m_MouseSelection2Delegate != null)
            {
                this.m_MouseSelection2Delegate(Button, x, y, oStringCoordForSelection);
            }
        }

        /// <summary>
        /// The window number arrives as int; the name and the window data arrive as object and are
        /// passed on as received.
        /// </summary>
        public void WindowSelection(int lWindow, object sWindowName, object pSortedWinData)
        {
            if (this.m_WindowSelectionDelegate != null)
            {
                this.m_WindowSelectionDelegate(lWindow, sWindowName, pSortedWinData);
            }
        }

        // Transfers the call to the user sink.
        public void MouseOn2(int Button, double x, double y, object objQueryTooltip)
        {
            if (this.m_MouseOn2Delegate != null)
            {
                this.m_MouseOn2Delegate(Button, x, y, objQueryTooltip);
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly creates helpers; the provider makes one per add_
        /// call and fills in the cookie and one delegate after Advise returns.
        /// </summary>
        internal _IEFIVue2DEvents_SinkHelper()
        {
            // A new helper starts with cookie 0 and no handler at all, so until the provider
            // assigns one, every callback on it does nothing.
            this.m_dwCookie = 0;
            this.m_MouseDownDelegate = null;
            this.m_PlusProcheDelegate = null;
            this.m_MouseMoveDelegate = null;
            this.m_MouseUpDelegate = null;
            this.m_MouseSelectionDelegate = null;
            this.m_MouseOnDelegate = null;
            this.m_MouseSelectionDblClickDelegate = null;
            this.m_MouseLeaveDelegate = null;
            this.m_MouseSelection2Delegate = null;
            this.m_WindowSelectionDelegate = null;
            this.m_MouseOn2Delegate = null;
        }
    }

    // Helper class that handle all event operation.
    internal sealed partial class _IEFIVue2DEvents_EventProvider : _IEFIVue2DEvents_Event, IDisposable
    {
        // Private class menbers.
        private WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// Helpers currently advised, in the order they were added. The list is null until Init
        /// runs and is set back to null when the last helper is removed, which is why each remove_
        /// checks it first.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not connected: add_ calls Init when it finds null, and a remove_ that drops
        /// the last helper releases the connection point and sets this field back to null.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        #region Constructor and Destructor.

        // Construction. Get a weak reference to the source IConnectionPointContainer interface.
        public _IEFIVue2DEvents_EventProvider(Object ConnectionPointContainer)
        {
            // The container is held weakly with trackResurrection false, so this provider on its
            // own does not keep the source alive. The cast throws InvalidCastException if the
            // argument does not support IConnectionPointContainer.
            m_wkConnectionPointContainer = new WeakReference(((IConnectionPointContainer)ConnectionPointContainer), false);
        }

        /// <summary>
        /// Calls Cleanup and then tells the runtime not to run a finalizer for this instance.
        /// </summary>
        public void Dispose()
        {
            this.Cleanup();
            GC.SuppressFinalize(this);
        }

        #endregion
        #region private functions.

        // First call to Advise will get a reference to the IConnectionPoint and
        // create the sink helper array (m_aEventSinkHelpers).
        private void Init()
        {
            // Receives the connection point found for the identifier below.
            IConnectionPoint pCP = null;
            Guid g1;
            // Sixteen bytes forming the identifier passed to FindConnectionPoint to pick the
            // connection point; the Guid byte-array constructor requires exactly 16 bytes.
            g1 = new System.Guid(new byte[] { 0x26, 0x1f, 0x6b, 0xbf, 200, 0x65, 0x4f, 0x41, 0x85, 4, 12, 0x4f, 0x41, 0xd7, 0x23, 0xc2 });
            ((IConnectionPointContainer)(this.m_wkConnectionPointContainer.Target)).FindConnectionPoint(ref g1, out pCP);
            // Storing a non-null value marks the provider as connected, so later add_ calls skip
            // Init.
            this.m_ConnectionPoint = pCP;
            // A new empty list replaces the field. In the add_ methods Init runs only while
            // m_ConnectionPoint is null, and a last removal nulls both fields together, so no live
            // helpers are discarded here.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        #endregion
        #region Implementation of _IEFIVue2DEvents_Event

        /// <summary>
        /// Gives the handler its own helper and its own connection. Adding handlers A and B for
        /// MouseDown yields two helpers with two cookies, each forwarding to one handler. Adding
        /// the same delegate twice also creates two helpers, and each remove_MouseDown call takes
        /// away only one of them.
        /// </summary>
        public void add_MouseDown(_IEFIVue2DEvents_MouseDownEventHandler handler)
        {
            // The lock keeps Init, Advise and the list update from interleaving with another add_
            // or remove_ on the same provider.
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    // Runs on the first add_ of any event, and again after the last helper of all
                    // events has been removed.
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                // Advise hands the helper to the COM source and returns the cookie that Unadvise
                // needs later. If Advise throws, the helper is never stored in the list.
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                // Only this one delegate field is set, which ties the helper to MouseDown alone.
                helper.m_MouseDownDelegate = handler;
                // Appended only after Advise succeeds, so every listed helper has a valid cookie.
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Example: the list holds h0 for MouseDown A and h1 for MouseMove B, so count is 2.
        /// Calling remove_MouseDown(A) matches h0 at i = 0, removes and unadvises it, and keeps the
        /// connection because count was 2. A later remove_MouseMove(B) sees count 1, removes h1,
        /// and releases the connection point.
        /// </summary>
        public void remove_MouseDown(_IEFIVue2DEvents_MouseDownEventHandler handler)
        {
            lock (this)
            {
                // A null list means nothing is advised, so the call does nothing and no exception
                // is raised.
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    // count is read before any removal; the do-while body runs only when the list
                    // holds at least one helper.
                    if (0 < count)
                    {
                        do
                        {
                            // Each element is a sink helper, since only helpers are added to this
                            // list.
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            // Delegate Equals compares target and method, so a new delegate built
                            // from the same method and object still matches. Helpers for other
                            // events have a null field here and are skipped.
                            if ((helper.m_MouseDownDelegate != null) && (helper.m_MouseDownDelegate.Equals(handler)))
                            {
                                // The entry is removed before Unadvise, and the loop breaks
                                // straight after, so the shifted indices are never read.
                                m_aEventSinkHelpers.RemoveAt(i);

                                // Unadvise with the stored cookie detaches only this helper's
                                // connection; the other helpers stay advised.
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                // count still holds the size from before RemoveAt, so count <= 1
                                // means the list held only this helper and is now empty. With
                                // count 2 the list keeps one helper and the connection point stays
                                // open.
                                if (count <= 1)
                                {
                                    // Releases this provider's runtime-callable-wrapper reference
                                    // to the connection point once no helpers remain.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    // Clearing both fields returns the provider to its starting
                                    // state, so the next add_ for any event calls Init again.
                                    m_aEventSinkHelpers = null;
                                }
                                // Only the first matching helper is removed per call; a duplicate
                                // registration needs another call.
                                break;
                            }

                            // With no match the loop runs until i equals count and the method
                            // returns without changing anything.
                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Same sequence as add_MouseDown, storing the handler in m_PlusProcheDelegate; the helper
        /// shares the one connection point and list with the helpers of every other event.
        /// </summary>
        public void add_PlusProche(_IEFIVue2DEvents_PlusProcheEventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                // Each add_ asks for a new cookie, so two PlusProche handlers are two separate
                // advise connections.
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                helper.m_PlusProcheDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// The search walks helpers of all events together; a MouseDown helper at any position is
        /// skipped because its m_PlusProcheDelegate is null.
        /// </summary>
        public void remove_PlusProche(_IEFIVue2DEvents_PlusProcheEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            // Removing a PlusProche handler that was never added leaves the list
                            // unchanged.
                            if ((helper.m_PlusProcheDelegate != null) && (helper.m_PlusProcheDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                // Releases the connection point only when the list had just this
                                // one helper, whichever events the earlier helpers had served.
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Registers a MouseMove handler with its own helper and cookie, connecting first if
        /// needed.
        /// </summary>
        public void add_MouseMove(_IEFIVue2DEvents_MouseMoveEventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                // The MouseMove helper forwards only the x and y values, because that event has no
                // button argument.
                helper.m_MouseMoveDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes one helper whose MouseMove delegate equals handler; a null handler matches none,
        /// because Equals(null) is false.
        /// </summary>
        public void remove_MouseMove(_IEFIVue2DEvents_MouseMoveEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            if ((helper.m_MouseMoveDelegate != null) && (helper.m_MouseMoveDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                // The cookie comes from the helper, not the handler, so the
                                // connection detached is exactly the one made when this helper was
                                // added.
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Registers a MouseUp handler; MouseDown and MouseUp handlers live in different helpers
        /// even when the same object handles both.
        /// </summary>
        public void add_MouseUp(_IEFIVue2DEvents_MouseUpEventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                // Advise happens inside the lock, so the list grows in the same order as the
                // cookies were issued to this provider.
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                helper.m_MouseUpDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Example: helpers [h0 MouseUp A, h1 MouseUp A] give count 2. The first call removes h0
        /// and keeps the connection; the second sees count 1, removes h1 and releases the
        /// connection point.
        /// </summary>
        public void remove_MouseUp(_IEFIVue2DEvents_MouseUpEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            if ((helper.m_MouseUpDelegate != null) && (helper.m_MouseUpDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                // count <= 1 also covers the case where the matched helper was the
                                // only one in the list, whatever its position.
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Registers a MouseSelection handler; the selection payload reaches it as an object.
        /// </summary>
        public void add_MouseSelection(_IEFIVue2DEvents_MouseSelectionEventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                // Only the single-click selection field is set; double-click selection needs
                // add_MouseSelectionDblClick.
                helper.m_MouseSelectionDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes the first helper holding an equal MouseSelection delegate and unadvises it.
        /// </summary>
        public void remove_MouseSelection(_IEFIVue2DEvents_MouseSelectionEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            // A handler added for MouseSelectionDblClick is not found here,
                            // because it sits in a different field of its helper.
                            if ((helper.m_MouseSelectionDelegate != null) && (helper.m_MouseSelectionDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Registers a handler for the tooltip-query event, following the same connect, advise,
        /// store order as the other add_ methods.
        /// </summary>
        public void add_MouseOn(_IEFIVue2DEvents_MouseOnEventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                // The cookie is stored before the handler, and both are set before the helper goes
                // into the list.
                helper.m_MouseOnDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes one MouseOn registration; a MouseOn2 handler with the same target is not
        /// affected.
        /// </summary>
        public void remove_MouseOn(_IEFIVue2DEvents_MouseOnEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            if ((helper.m_MouseOnDelegate != null) && (helper.m_MouseOnDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                // Closing the connection here also resets the list, so a later
                                // remove_ for any event finds null and does nothing until the next
                                // add_.
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Registers a double-click selection handler on a fresh helper.
        /// </summary>
        public void add_MouseSelectionDblClick(_IEFIVue2DEvents_MouseSelectionDblClickEventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                // Stores the handler in the double-click field, the only field this helper
                // forwards.
                helper.m_MouseSelectionDblClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes the first helper whose double-click delegate equals handler, then unadvises it.
        /// </summary>
        public void remove_MouseSelectionDblClick(_IEFIVue2DEvents_MouseSelectionDblClickEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            if ((helper.m_MouseSelectionDblClickDelegate != null) && (helper.m_MouseSelectionDblClickDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                if (count <= 1)
                                {
                                    // After this release, m_ConnectionPoint is null again and the
                                    // weakly held container must still be reachable for the next
                                    // Init.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Registers a MouseLeave handler; the helper invokes it with no arguments.
        /// </summary>
        public void add_MouseLeave(_IEFIVue2DEvents_MouseLeaveEventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                // Sets the parameterless MouseLeave delegate on this helper.
                helper.m_MouseLeaveDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Unadvises the first helper matching handler for MouseLeave and shrinks the list by one.
        /// </summary>
        public void remove_MouseLeave(_IEFIVue2DEvents_MouseLeaveEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            // A helper serving any other event has a null MouseLeave field and
                            // fails this test at once.
                            if ((helper.m_MouseLeaveDelegate != null) && (helper.m_MouseLeaveDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Registers a MouseSelection2 handler, which receives the button and coordinates along
        /// with the selection object.
        /// </summary>
        public void add_MouseSelection2(_IEFIVue2DEvents_MouseSelection2EventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                // Stores the handler in the MouseSelection2 field, the only one this helper
                // forwards.
                helper.m_MouseSelection2Delegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes one MouseSelection2 registration; MouseSelection registrations are matched only
        /// by remove_MouseSelection.
        /// </summary>
        public void remove_MouseSelection2(_IEFIVue2DEvents_MouseSelection2EventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            if ((helper.m_MouseSelection2Delegate != null) && (helper.m_MouseSelection2Delegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                if (count <= 1)
                                {
                                    // Releases the connection point only when no helper of any
                                    // event remains.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Registers a WindowSelection handler with its own helper and cookie.
        /// </summary>
        public void add_WindowSelection(_IEFIVue2DEvents_WindowSelectionEventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                // The int window number and the two object arguments will reach this delegate
                // unchanged.
                helper.m_WindowSelectionDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes the first WindowSelection helper equal to handler and detaches its connection.
        /// </summary>
        public void remove_WindowSelection(_IEFIVue2DEvents_WindowSelectionEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            if ((helper.m_WindowSelectionDelegate != null) && (helper.m_WindowSelectionDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                // With count greater than 1 the connection point stays open for
                                // the helpers still in the list.
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        /// <summary>
        /// Registers a MouseOn2 handler, which receives the button and coordinates along with the
        /// tooltip query object.
        /// </summary>
        public void add_MouseOn2(_IEFIVue2DEvents_MouseOn2EventHandler handler)
        {
            lock (this)
            {
                // Init if we haven't already done so.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Create the new sink.
                _IEFIVue2DEvents_SinkHelper helper = new _IEFIVue2DEvents_SinkHelper();

                // Store the new sink in the arrylist
                int iTemp = 0;
                // A failed Advise leaves any earlier helpers and the list as they were.
                this.m_ConnectionPoint.Advise(helper, out iTemp);
                helper.m_dwCookie = iTemp;
                // Stores the handler in the MouseOn2 field, the only one this helper forwards.
                helper.m_MouseOn2Delegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes one MouseOn2 registration; after it, the same handler may still be registered if
        /// it was added more than once.
        /// </summary>
        public void remove_MouseOn2(_IEFIVue2DEvents_MouseOn2EventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Find the helper with the given delegate.
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _IEFIVue2DEvents_SinkHelper helper = (_IEFIVue2DEvents_SinkHelper)m_aEventSinkHelpers[i];

                            // Only MouseOn2 fields are compared, so MouseOn helpers with an equal
                            // delegate are left in place.
                            if ((helper.m_MouseOn2Delegate != null) && (helper.m_MouseOn2Delegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);

                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);

                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    // Both fields are null from here on, matching the state before
                                    // the first add_.
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }

                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        #endregion
    }

    /// <summary>
    /// Sink for the 3D event interface. It has the same attributes and the same forward-if-set
    /// pattern as the 2D helper, but covers six events and receives coordinates as int instead of
    /// double.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _IEFIVue3DEvents_SinkHelper : _IEFIVue3DEvents
    {
        /// <summary>
        /// One delegate field per event of this interface; a field left null makes that callback do
        /// nothing.
        /// </summary>
        public _IEFIVue3DEvents_MouseDownEventHandler m_MouseDownDelegate;
        public _IEFIVue3DEvents_MouseMoveEventHandler m_MouseMoveDelegate;
        public _IEFIVue3DEvents_MouseSelectionEventHandler m_MouseSelectionDelegate;
        public _IEFIVue3DEvents_MouseOnEventHandler m_MouseOnDelegate;
        public _IEFIVue3DEvents_MouseUpEventHandler m_MouseUpDelegate;
        public _IEFIVue3DEvents_WindowSelectionEventHandler m_WindowSelectionDelegate;
        /// <summary>
        /// Cookie from Advise for this helper, kept for a later Unadvise.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Button and the int coordinates are passed on unchanged when a MouseDown handler is set.
        /// </summary>
        public void MouseDown(int button, int x, int y)
        {
            if (this.m_MouseDownDelegate != null)
            {
                this.m_MouseDownDelegate(button, x, y);
            }
        }

        /// <summary>
        /// Unlike the 2D MouseMove, this event carries a button value along with the coordinates.
        /// </summary>
        public void MouseMove(int Button, int x, int y)
        {
            if (this.m_MouseMoveDelegate != null)
            {
                this.m_MouseMoveDelegate(Button, x, y);
            }
        }

        /// <summary>
        /// The extra object argument is forwarded as received; the helper does not inspect it.
        /// </summary>
        public void MouseSelection(int Button, int x, int y, object lParam)
        {
            if (this.m_MouseSelectionDelegate != null)
            {
                this.m_MouseSelectionDelegate(Button, x, y, lParam);
            }
        }

        /// <summary>
        /// Forwards the button, coordinates and key object to the handler; does nothing when no
        /// handler is set.
        /// </summary>
        public void MouseOn(int Button, int x, int y, object Key)
        {
            if (this.m_MouseOnDelegate != null)
            {
                this.m_MouseOnDelegate(Button, x, y, Key);
            }
        }

        /// <summary>
        /// Same argument shape as MouseDown, routed to the MouseUp delegate.
        /// </summary>
        public void MouseUp(int button, int x, int y)
        {
            if (this.m_MouseUpDelegate != null)
            {
                this.m_MouseUpDelegate(button, x, y);
            }
        }

        /// <summary>
        /// The window number and the two object arguments are passed through unchanged.
        /// </summary>
        public void WindowSelection(int Window, object sWindowName, object swinData)
        {
            if (this.m_WindowSelectionDelegate != null)
            {
                this.m_WindowSelectionDelegate(Window, sWindowName, swinData);
            }
        }

        /// <summary>
        /// Internal, so only this assembly can create 3D helpers.
        /// </summary>
        internal _IEFIVue3DEvents_SinkHelper()
        {
            // Starts with cookie 0 and every handler null, so no event is forwarded until a
            // delegate is assigned.
            this.m_dwCookie = 0;
            this.m_MouseDownDelegate = null;
            this.m_MouseMoveDelegate = null;
            this.m_MouseSelectionDelegate = null;
            this.m_MouseOnDelegate = null;
            this.m_MouseUpDelegate = null;
            this.m_WindowSelectionDelegate = null;
        }
    }
}
