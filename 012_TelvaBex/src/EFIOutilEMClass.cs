/*
 * Exposes a COM coclass to .NET, so managed code can create it and call four methods whose bodies
 * run inside the COM object. The runtime marshals every argument and return value as a COM
 * interface or IDispatch pointer. InitOutil takes an IDispatch object, and the other three take an
 * EFIArrete and return EFIPLine or EFIMesh interfaces.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// With ComImport and this Guid, constructing the class creates the COM object registered under
    /// that CLSID. ComSourceInterfaces lets managed handlers subscribe to the _IEFIOutilEMEvents
    /// events.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("380412DE-F2D1-4782-8F96-A290EAC180BF")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces(typeof(_IEFIOutilEMEvents))]
    public class EFIOutilEMClass : IEFIOutilEM, EFIOutilEM, _IEFIOutilEMEvents_Event {
        
        /// <summary>
        /// These methods are extern with InternalCall, so they have no managed body and each call
        /// is forwarded through the runtime wrapper.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern bool InitOutil([MarshalAs(UnmanagedType.IDispatch)] object @EFIOutil);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine TraceTournage([MarshalAs(UnmanagedType.Interface)] EFIArrete @ArrDeplacement);
        
        /// <summary>
        /// VD and VF are passed as EFIVecteur interface pointers alongside the EFIArrete.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIMesh VolumeDeplaceFraisage([MarshalAs(UnmanagedType.Interface)] EFIArrete @ArrDeplacement, [MarshalAs(UnmanagedType.Interface)] EFIVecteur @VD, [MarshalAs(UnmanagedType.Interface)] EFIVecteur @VF);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIMesh VolumeDeplaceTournage([MarshalAs(UnmanagedType.Interface)] EFIArrete @ArrDeplacement);
    }
}
