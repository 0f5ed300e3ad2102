/*
 * Exposes a creatable COM coclass whose members pair setters taking three doubles with getters
 * returning EFIVecteur interfaces. Every body lives in the COM object that the runtime creates for
 * the class GUID.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("481366AF-6576-44B1-BF05-E05C0E739B46"), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class EFIAttSimulationEMClass : IEFIAttSimulationEM, EFIAttSimulationEM
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIVecteur getTangenteDepart();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIVecteur getTangenteFin();
        /// <summary>
        /// Components go in as three plain doubles, but the matching getter returns an interface
        /// wrapper rather than numbers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern void setTangenteDepart(double X, double Y, double Z);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
        public virtual extern void setTangenteFin(double X, double Y, double Z);
    }
}
