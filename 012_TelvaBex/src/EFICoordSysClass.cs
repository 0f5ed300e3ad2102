/*
 * Wraps a creatable COM object that is set through three XYZ triples, for the origin, Ox and Oz,
 * and duplicated through Copie, which returns an EFICoordSys interface.
 */
namespace TelvaBex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("BC558D7D-B373-47F4-B234-AF94BED5FB81"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport, ClassInterface(ClassInterfaceType.None)]
    public class EFICoordSysClass : IEFICoordSys, EFICoordSys
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1f)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFICoordSys Copie();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern void setOrigine(double X, double Y, double Z);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern void setOx(double X, double Y, double Z);
        /// <summary>
        /// Only Ox and Oz take triples here; no setter for a third axis is declared.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern void setOz(double X, double Y, double Z);
    }
}
