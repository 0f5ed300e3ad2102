/*
 * Declares COM calls on an external object and reuses IEFIBezier3's three EFIPLine getters at
 * dispatch ids 1 to 3. Member order must match the object's vtable for early-bound calls, while
 * DispIds serve late-bound IDispatch calls.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;
    
    
    
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("31E0BA3A-7F07-4966-9B1A-227C42A3C28F")]
    public interface IEFIBezierR2
    {
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getEnveloppe();
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getSegmentApproximation(double Erreur, double lmin);
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getArcApproximation(double Erreur, double lmin);
        /// <summary>
        /// V crosses as a VARIANT, so its expected contents are fixed by the implementation.
        /// </summary>
        [DispId(4)]
        void InitBezierR2([MarshalAs(UnmanagedType.Struct)] object V);
        [DispId(5)]
        void TestMemory();
        /// <summary>
        /// All six arguments cross as interface pointers, so each must be a COM object of the
        /// declared type.
        /// </summary>
        [DispId(6)]
        void InitArcHyperbole([MarshalAs(UnmanagedType.Interface)] EFIPoint Sommet, [MarshalAs(UnmanagedType.Interface)] EFIVecteur Axe, [MarshalAs(UnmanagedType.Interface)] EFIPoint Point1, [MarshalAs(UnmanagedType.Interface)] EFIVecteur Tan1, [MarshalAs(UnmanagedType.Interface)] EFIPoint PDepart, [MarshalAs(UnmanagedType.Interface)] EFIPoint PFin);
        [DispId(7)]
        void setPointControle(double X, double Y, double Z, double W);
        [DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getPolygone();
    }
}
