/*
 * Declares COM calls on an external object: InitBezier passes a VARIANT, getEnveloppe, getPolygone
 * and both approximation getters return EFIPLine pointers, and IsLine returns a bool.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;
    
    
    
    [ComImport]
    [Guid("787F7838-7612-457B-9DD5-EC0EB88BB160")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IEFIBezier3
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
        /// Struct marshals V as a VARIANT, so what it must contain is decided by the COM side, not
        /// by this signature.
        /// </summary>
        [DispId(4)]
        void InitBezier([MarshalAs(UnmanagedType.Struct)] object V);
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIPLine getPolygone();
        [DispId(6)]
        bool IsLine();
    }
}
