/*
 * Wraps a creatable COM object that also implements IEFIAttributList, so one instance serves both
 * geometry calls and attribute storage. Geometry members take coordinates as doubles, points as
 * interfaces, and matrices or translations as VARIANTs. The four attribute-list members carry no
 * DispId here.
 */
namespace TelvaBex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("1F31D728-726E-4C82-B12B-5EA3210AD148"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), ComImport]
    public class EFICercleClass : IEFICercle, EFICercle, IEFIAttributList
    {
        /// <summary>
        /// Takes an int count and returns an EFIPLine. Which counts are accepted is decided by the
        /// COM object; nothing is checked on the managed side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine Cut(int nb);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
        public virtual extern void setDepart(double X, double Y, double Z);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x11)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFICercle Copie();
        /// <summary>
        /// Tangente is an optional VARIANT. A caller who omits it sends a VARIANT holding the
        /// integer 0, not a missing value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPoint Eval(double T, [In, Optional, DefaultParameterValue(0), MarshalAs(UnmanagedType.Struct)] object Tangente);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(15)]
        public virtual extern void FacteurEchelle(double S);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(13)]
        public virtual extern void Init3Points([MarshalAs(UnmanagedType.Interface)] EFIPoint P1, [MarshalAs(UnmanagedType.Interface)] EFIPoint P2, [MarshalAs(UnmanagedType.Interface)] EFIPoint P3);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x13)]
        public virtual extern bool IsValid();
        /// <summary>
        /// MultMatrix and Translate both pass their argument as a VARIANT, so this layer accepts
        /// any managed value the marshaler can convert.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(14)]
        public virtual extern void MultMatrix([MarshalAs(UnmanagedType.Struct)] object M);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x12)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFICercle Retourne();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern void setCentre(double X, double Y, double Z);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void setNormale(double X, double Y, double Z);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10)]
        public virtual extern void Translate([MarshalAs(UnmanagedType.Struct)] object T);
        /// <summary>
        /// Get, Remove, Set and CopieVers implement IEFIAttributList. Entries are addressed by an
        /// int ID, Set takes an IEFIAttribut, and CopieVers takes another IEFIAttributList as the
        /// destination.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEFIAttribut Get(int ID);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove(int ID);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Set([MarshalAs(UnmanagedType.Interface)] IEFIAttribut Attribut);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void CopieVers([MarshalAs(UnmanagedType.Interface)] IEFIAttributList AttlDest);
    }
}
