/*
 * Declares a dual COM interface with two initialising methods that take a VARIANT and a bool, one
 * of them adding two doubles, and four getters that return EFIPLine interface pointers.
 * FNonExtensible tells late-bound callers that no members exist beyond those listed.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    [Guid("F8874048-1F1B-4048-8C6A-FC2C18E923F6")]
    public interface IEFINurbs
    {
        /// <summary>
        /// In COM interop a bool marshals as VARIANT_BOOL, both as a parameter and as a return
        /// value.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool InitNurbs([MarshalAs(UnmanagedType.Struct)] [In()] object V, bool Nurbs2D);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool InitNurbstdtf([MarshalAs(UnmanagedType.Struct)] [In()] object V, bool Nurbs2D, double td, double tf);

        /// <summary>
        /// The returned interface pointer is wrapped in a runtime-callable wrapper typed as
        /// EFIPLine.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        EFIPLine getSegmentApproximation(double Erreur, double lmin);
        
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        EFIPLine getArcApproximation(double Erreur, double lmin);
        
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        EFIPLine getEnveloppe();
        
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        EFIPLine getPolygone();
    }
}
