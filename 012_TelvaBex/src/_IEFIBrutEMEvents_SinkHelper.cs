namespace TelvaBex
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    // _IEFIBrutEMEvents_SinkHelper
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class _IEFIBrutEMEvents_SinkHelper : _IEFIBrutEMEvents
    {
        public int m_dwCookie;
        internal _IEFIBrutEMEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
        }
    }
    internal sealed partial class _IEFIBrutEMEvents_EventProvider : _IEFIBrutEMEvents_Event, System.IDisposable
    {
        /// <summary>
        /// Held weakly so the container can be collected. After that, Init dereferences a null
        /// Target and throws.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint = null;
            // This event interface ID selects which connection point FindConnectionPoint returns.
            // It differs from the tool provider's ID and must match the library.
            System.Guid tmpEventGuid = new System.Guid(new byte[] {
                        249,
                        245,
                        215,
                        248,
                        38,
                        16,
                        212,
                        75,
                        143,
                        168,
                        84,
                        220,
                        31,
                        117,
                        170,
                        39});
            System.Runtime.InteropServices.ComTypes.IConnectionPointContainer tmpConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(this.m_wkConnectionPointContainer.Target));
            // If the container lacks this connection point, the COM error becomes an exception,
            // and m_ConnectionPoint and the sink list stay unset.
            tmpConnectionPointContainer.FindConnectionPoint(ref tmpEventGuid, out tempConnectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(tempConnectionPoint));
            // The sink list stays null until Init has completed.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        public _IEFIBrutEMEvents_EventProvider(object container)
        {
            // The cast throws InvalidCastException immediately if container does not implement
            // IConnectionPointContainer.
            this.m_wkConnectionPointContainer = new System.WeakReference(((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container)), false);
        }
        public void Dispose()
        {
            this.Cleanup();
            // Reached only when Cleanup did not throw.
            System.GC.SuppressFinalize(this);
        }
    }
}
