/*
 * Declares COM calls on an external object: InitAreteSimulation takes two interface objects, two
 * EFIVecteur directions and a double, and AreteSimulationStep hands back a point, a direction and
 * ParamFin through out parameters. UpdatePasAreteSimulation passes a new double, and RemovePline
 * takes an EFIOutilEM and an EFIPLine.
 */
namespace TelvaBex
{
    using System;
    using System.Runtime.InteropServices;


    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("91B56B06-12EF-4EC2-97D9-694FD210E48E")]
    public interface IEFIBrutEM
    {
        [DispId(2)]
        void InitAreteSimulation([MarshalAs(UnmanagedType.Interface)] EFIOutilEM OutilSimul, [MarshalAs(UnmanagedType.Interface)] EFIArrete AreteSimul,
            [MarshalAs(UnmanagedType.Interface)] EFIVecteur VDirDepart, [MarshalAs(UnmanagedType.Interface)] EFIVecteur VDirFin, double PasSimul);

        /// <summary>
        /// The callee fills all three out values; the point and direction arrive as managed
        /// references to COM objects.
        /// </summary>
        [DispId(3)]
        void AreteSimulationStep([MarshalAs(UnmanagedType.Interface)] out EFIPoint CurrentPoint, [MarshalAs(UnmanagedType.Interface)] out EFIVecteur CurrentDirection, out double ParamFin);

        [DispId(5)]
        void UpdatePasAreteSimulation(double PasSimulation);

        [DispId(6)]
        void RemovePline([MarshalAs(UnmanagedType.Interface)] EFIOutilEM OutilSimul, [MarshalAs(UnmanagedType.Interface)] EFIPLine PlineSimul);
    }
}
