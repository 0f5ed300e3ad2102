/*
 * Wraps a COM curve component. Creating EFINurbsClass activates the object under its GUID, the
 * Init methods hand it a VARIANT plus a bool flag and report through a bool result, and the get
 * methods return EFIPLine interface pointers built by the component.
 */
namespace TelvaBex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("3F2AE9C8-6A70-44B4-8656-ED4AD2B4463F"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class EFINurbsClass : IEFINurbs, EFINurbs
    {
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern bool InitNurbs([In, MarshalAs(UnmanagedType.Struct)] object V, [In] bool Nurbs2D);
        /// <summary>
        /// Takes the same V and Nurbs2D arguments as InitNurbs, plus two doubles, td and tf, which
        /// are forwarded unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern bool InitNurbstdtf([In, MarshalAs(UnmanagedType.Struct)] object V, [In] bool Nurbs2D, [In] double td, [In] double tf);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getSegmentApproximation([In] double Erreur, [In] double lmin);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getArcApproximation([In] double Erreur, [In] double lmin);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getEnveloppe();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getPolygone();
    }
}
