/*
 * Wraps a hidden but creatable COM coclass. InitBezier takes one VARIANT. The other members return
 * EFIPLine interfaces or a bool, and the two approximation getters each take an error value and a
 * minimum length as doubles.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden), Guid("16C0D439-186D-4835-BE66-BFE662745967"), ComImport]
    public class EFIBezier3Class : IEFIBezier3, EFIBezier3
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getArcApproximation(double Erreur, double lmin);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getEnveloppe();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getPolygone();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getSegmentApproximation(double Erreur, double lmin);
        /// <summary>
        /// The argument is marshaled as a VARIANT, so the managed object passed must be convertible
        /// to one, or the interop marshaler throws before the COM object is reached.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void InitBezier([MarshalAs(UnmanagedType.Struct)] object V);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern bool IsLine();
    }
}
