/*
 * Binds one COM call, dispatch id 17, that returns an EFIAttUNIWIN as an interface pointer from
 * the external object.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;
    
    
    
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("9F92DEB0-6BD2-4466-829D-BDF94ECA91AE")]
    public interface IEFIAttUNIWIN
    {
        [DispId(17)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIAttUNIWIN Copie();
    }
}
