/*
 * Wraps a creatable COM object that is set up from points, VARIANT planes or XYZ triples, queried
 * with points, and given polylines or other objects together with caller-supplied collections.
 * Results come back as bools, a double, EFIDroite interfaces or nothing at all.
 */
namespace TelvaBex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("C188F0C0-99D9-4E85-AD84-79674675FFE4"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport, ClassInterface(ClassInterfaceType.None)]
    public class EFIDroiteClass : IEFIDroite, EFIDroite
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
        public virtual extern bool ADroite2D([MarshalAs(UnmanagedType.Interface)] EFIPoint P);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
        public virtual extern void Bissectrice([MarshalAs(UnmanagedType.Interface)] EFIPoint pt, [MarshalAs(UnmanagedType.Interface)] EFIPoint Pt1, [MarshalAs(UnmanagedType.Interface)] EFIPoint Pt2);
        /// <summary>
        /// Decoupe, Intersection and In return void and take their collection as an IDispatch
        /// pointer, so the caller must create the collection beforehand and pass a COM-visible
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(11)]
        public virtual extern void Decoupe([MarshalAs(UnmanagedType.Interface)] EFIPLine PL, [MarshalAs(UnmanagedType.IDispatch)] object ColPLine);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(14)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIDroite Copie();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(15)]
        public virtual extern double Eval2D(double X);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern void Init2Points([MarshalAs(UnmanagedType.Interface)] EFIPoint PointDepart, [MarshalAs(UnmanagedType.Interface)] EFIPoint PointFin);
        /// <summary>
        /// Init2Planes returns a bool while Init2Points returns nothing, so only the plane form
        /// reports an outcome for the caller to check.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x11)]
        public virtual extern bool Init2Planes([MarshalAs(UnmanagedType.Struct)] object plan1, [MarshalAs(UnmanagedType.Struct)] object plan2);
        /// <summary>
        /// The objet argument is typed only as IDispatch, so any COM-visible object can be passed;
        /// which kinds are handled is up to the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern void Intersection([MarshalAs(UnmanagedType.IDispatch)] object objet, [MarshalAs(UnmanagedType.IDispatch)] object Collection);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(12)]
        public virtual extern void In([MarshalAs(UnmanagedType.Interface)] EFIPLine PL2, bool Strict, [MarshalAs(UnmanagedType.IDispatch)] object col);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
        public virtual extern bool IsOn([MarshalAs(UnmanagedType.Interface)] EFIPoint P);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
        public virtual extern void Mediatrice([MarshalAs(UnmanagedType.Interface)] EFIPoint Pt1, [MarshalAs(UnmanagedType.Interface)] EFIPoint Pt2);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(13)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIDroite ProjectionSurPlan([MarshalAs(UnmanagedType.Struct)] object Plan);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void setDepart(double X, double Y, double Z);
        /// <summary>
        /// The file name crosses as a BSTR, with couleur as an int and longueur as a double.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10)]
        public virtual extern void ToAutocad3D([MarshalAs(UnmanagedType.BStr)] string fichier, int couleur, double longueur);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern void setDirecteur(double X, double Y, double Z);
    }
}
