namespace TelvaBex
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    // _IEFIOutilEMEvents_SinkHelper
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class _IEFIOutilEMEvents_SinkHelper : _IEFIOutilEMEvents
    {
        public int m_dwCookie;
        internal _IEFIOutilEMEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
        }
    }
    internal sealed partial class _IEFIOutilEMEvents_EventProvider : _IEFIOutilEMEvents_Event, System.IDisposable
    {
        /// <summary>
        /// Held weakly so this provider does not keep the COM container alive. Once the container
        /// is collected, Target is null and the FindConnectionPoint call in Init throws.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint = null;
            // This is the interface ID of the event source looked up on the container. It must
            // stay equal to the library's event interface.
            System.Guid tmpEventGuid = new System.Guid(new byte[] {
                        151,
                        1,
                        191,
                        37,
                        175,
                        168,
                        103,
                        69,
                        144,
                        48,
                        123,
                        175,
                        236,
                        197,
                        135,
                        193});
            System.Runtime.InteropServices.ComTypes.IConnectionPointContainer tmpConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(this.m_wkConnectionPointContainer.Target));
            // A failing HRESULT here, such as an unsupported interface, surfaces as an exception
            // and leaves m_ConnectionPoint unset.
            tmpConnectionPointContainer.FindConnectionPoint(ref tmpEventGuid, out tempConnectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(tempConnectionPoint));
            // Only Init creates the sink list, so the list is null until Init has run.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        public _IEFIOutilEMEvents_EventProvider(object container)
        {
            // The cast throws InvalidCastException at construction if container is not an
            // IConnectionPointContainer.
            this.m_wkConnectionPointContainer = new System.WeakReference(((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container)), false);
        }
        public void Dispose()
        {
            this.Cleanup();
            // Finalization is suppressed only after Cleanup returns without throwing.
            System.GC.SuppressFinalize(this);
        }
    }
}
