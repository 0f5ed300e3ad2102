/*
 * Declares COM calls on an external EFIDroite object, which is set up through Init2Points,
 * Init2Planes, or setDepart together with setDirecteur. Intersection, Decoupe and In take an extra
 * IDispatch argument, while the bool tests and Eval2D return their values directly. Member order
 * must match the vtable for early-bound calls.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;


    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("218D40D2-E4F7-467D-BFC2-14024CFB8E8F")]
    public interface IEFIDroite
    {
        [DispId(3)]
        void Init2Points([MarshalAs(UnmanagedType.Interface)] EFIPoint PointDepart, [MarshalAs(UnmanagedType.Interface)] EFIPoint PointFin);

        [DispId(4)]
        void setDepart(double X, double Y, double Z);

        [DispId(5)]
        void setDirecteur(double X, double Y, double Z);

        /// <summary>
        /// Both arguments are marshaled as IDispatch, so each passed object is handed over through
        /// its IDispatch interface.
        /// </summary>
        [DispId(6)]
        void Intersection([MarshalAs(UnmanagedType.IDispatch)] object objet, [MarshalAs(UnmanagedType.IDispatch)] object Collection);

        [DispId(7)]
        void Mediatrice([MarshalAs(UnmanagedType.Interface)] EFIPoint Pt1, [MarshalAs(UnmanagedType.Interface)] EFIPoint Pt2);

        [DispId(8)]
        void Bissectrice([MarshalAs(UnmanagedType.Interface)] EFIPoint pt, [MarshalAs(UnmanagedType.Interface)] EFIPoint Pt1, [MarshalAs(UnmanagedType.Interface)] EFIPoint Pt2);

        [DispId(9)]
        bool IsOn([MarshalAs(UnmanagedType.Interface)] EFIPoint P);

        [DispId(10)]
        bool ADroite2D([MarshalAs(UnmanagedType.Interface)] EFIPoint P);

        [DispId(11)]
        void Decoupe([MarshalAs(UnmanagedType.Interface)] EFIPLine PL, [MarshalAs(UnmanagedType.IDispatch)] object ColPLine);

        [DispId(12)]
        void In([MarshalAs(UnmanagedType.Interface)] EFIPLine PL2, bool Strict, [MarshalAs(UnmanagedType.IDispatch)] object col);

        /// <summary>
        /// Plan crosses as a VARIANT, and the returned line comes back as an interface pointer.
        /// </summary>
        [DispId(13)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIDroite ProjectionSurPlan([MarshalAs(UnmanagedType.Struct)] object Plan);

        [DispId(14)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIDroite Copie();

        [DispId(15)]
        double Eval2D(double X);

        /// <summary>
        /// fichier is marshaled as a BSTR, while couleur and longueur pass by value as int and
        /// double.
        /// </summary>
        [DispId(16)]
        void ToAutocad3D([MarshalAs(UnmanagedType.BStr)] string fichier, int couleur, double longueur);

        /// <summary>
        /// Both planes cross as VARIANTs, and the bool result is a VARIANT_BOOL under default COM
        /// marshaling.
        /// </summary>
        [DispId(17)]
        bool Init2Planes([MarshalAs(UnmanagedType.Struct)] object plan1, [MarshalAs(UnmanagedType.Struct)] object plan2);
    }
}
