/*
 * Wraps a creatable COM object that also raises events. ComSourceInterfaces names
 * _IEFIBrutEMEvents as its source interface, and implementing _IEFIBrutEMEvents_Event lets managed
 * code subscribe through the runtime's connection-point bridge. Its methods take tool, edge,
 * vector and polyline interfaces plus double step values.
 */
namespace TelvaBex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("F24CF000-1A81-4EAC-A7C7-7BD05EADEE42"), ComSourceInterfaces("TelvaBex._IEFIBrutEMEvents\0\0"), ComImport]
    public class EFIBrutEMClass : IEFIBrutEM, EFIBrutEM, _IEFIBrutEMEvents_Event
    {
        /// <summary>
        /// The three results come back through out parameters, so one call yields a point wrapper,
        /// a direction wrapper and a double, and the caller need not preassign them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern void AreteSimulationStep([MarshalAs(UnmanagedType.Interface)] out EFIPoint CurrentPoint, [MarshalAs(UnmanagedType.Interface)] out EFIVecteur CurrentDirection, out double ParamFin);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern void InitAreteSimulation([MarshalAs(UnmanagedType.Interface)] EFIOutilEM OutilSimul, [MarshalAs(UnmanagedType.Interface)] EFIArrete AreteSimul, [MarshalAs(UnmanagedType.Interface)] EFIVecteur VDirDepart, [MarshalAs(UnmanagedType.Interface)] EFIVecteur VDirFin, double PasSimul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern void RemovePline([MarshalAs(UnmanagedType.Interface)] EFIOutilEM OutilSimul, [MarshalAs(UnmanagedType.Interface)] EFIPLine PlineSimul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern void UpdatePasAreteSimulation(double PasSimulation);
    }
}
