/*
 * setOrigine, setOx and setOz each pass three doubles to the external object, and Copie, at
 * dispatch id 31, returns an EFICoordSys interface pointer.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;


    [ComImport]
    [Guid("6FD64307-DCD8-4332-AF3F-D294D7B86731")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IEFICoordSys
    {
        [DispId(1)]
        void setOrigine(double X, double Y, double Z);

        [DispId(2)]
        void setOx(double X, double Y, double Z);

        [DispId(3)]
        void setOz(double X, double Y, double Z);

        [DispId(31)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFICoordSys Copie();
    }
}
