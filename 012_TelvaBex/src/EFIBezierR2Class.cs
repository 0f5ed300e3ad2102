/*
 * Wraps a hidden, creatable COM coclass with the same envelope, polygon and approximation getters
 * as EFIBezier3Class. It offers three ways to supply data: a VARIANT, a point given as four
 * doubles, or six EFIPoint and EFIVecteur interfaces.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("0665508B-E973-4D07-A63F-0D29EA4ECE00"), ClassInterface(ClassInterfaceType.None), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden)]
    public class EFIBezierR2Class : IEFIBezierR2, EFIBezierR2
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getArcApproximation(double Erreur, double lmin);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getEnveloppe();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getPolygone();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getSegmentApproximation(double Erreur, double lmin);
        /// <summary>
        /// All six arguments cross as COM interface pointers, so each must be an object
        /// implementing the declared interface; plain managed values are not accepted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern void InitArcHyperbole([MarshalAs(UnmanagedType.Interface)] EFIPoint Sommet, [MarshalAs(UnmanagedType.Interface)] EFIVecteur Axe, [MarshalAs(UnmanagedType.Interface)] EFIPoint Point1, [MarshalAs(UnmanagedType.Interface)] EFIVecteur Tan1, [MarshalAs(UnmanagedType.Interface)] EFIPoint PDepart, [MarshalAs(UnmanagedType.Interface)] EFIPoint PFin);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void InitBezierR2([MarshalAs(UnmanagedType.Struct)] object V);
        /// <summary>
        /// Takes four doubles rather than an EFIPoint, so a caller passes W explicitly alongside X,
        /// Y and Z.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
        public virtual extern void setPointControle(double X, double Y, double Z, double W);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern void TestMemory();
    }
}
