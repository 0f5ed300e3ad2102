/*
 * Declares a COM dual interface whose calls go to an external object: two setters pass three
 * doubles each, and two getters return EFIVecteur interface pointers.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;
    
    
    
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("0C7151B8-A546-41B7-B287-807967244AAB")]
    public interface IEFIAttSimulationEM
    {
        [DispId(6)]
        void setTangenteDepart(double X, double Y, double Z);
        [DispId(7)]
        void setTangenteFin(double X, double Y, double Z);
        /// <summary>
        /// The result comes back as a COM interface pointer wrapped for managed use.
        /// </summary>
        [DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIVecteur getTangenteDepart();
        [DispId(9)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIVecteur getTangenteFin();
    }
}
