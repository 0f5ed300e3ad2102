/*
 * Declares a dual COM interface whose calls the runtime forwards to the COM object behind an
 * instance; values cross as doubles, ints, a BSTR, an IDispatch pointer and VARIANTs.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// The GUID is the interface ID used in QueryInterface, so changing it stops the cast to this
    /// interface from binding.
    /// </summary>
    [Guid("75C30B73-DF3F-4D58-8692-7221AD4F7261")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface IEFIModeleGeomUtil
    {
        /// <summary>
        /// DispIds serve late-bound IDispatch callers and must match the server's numbering.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        double SetEFIModeleGeomTOL(double epsilon);
        
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int Clock();
        
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        double GetEFIModeleGeomTOL();
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int CheckMemory();
        
        /// <summary>
        /// The returned BSTR becomes a managed string, and the marshaler frees the native copy.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string Memoire();
        
        /// <summary>
        /// The argument is passed as an IDispatch pointer, so any COM object exposing IDispatch is
        /// accepted.
        /// </summary>
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetSldworksPtr([MarshalAs(UnmanagedType.IDispatch)] [In()] object pDispSldworks);
        
        /// <summary>
        /// Struct on an object parameter or return means VARIANT, converted to and from a managed
        /// object.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        object InverseXForm([MarshalAs(UnmanagedType.Struct)] [In()] object XForm);
        
        /// <summary>
        /// Each ref double crosses as a double pointer, so the callee reads and writes the caller's
        /// variables directly.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void iInverseXForm(ref double XForm, ref double XForm_i);
        
        /// <summary>
        /// The ref VARIANT goes both ways: what the caller stores is sent, and what the callee
        /// writes replaces it.
        /// </summary>
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MultXForm([MarshalAs(UnmanagedType.Struct)] [In()] object XForm1, [MarshalAs(UnmanagedType.Struct)] [In()] object XForm2, [MarshalAs(UnmanagedType.Struct)] [In()] [Out()] ref object XForm);
    }
}
