/*
 * Binds one COM call, dispatch id 2, whose result is typed as this same interface, so calls can be
 * chained.
 */
namespace TelvaBex
{
    using System.Runtime.InteropServices;
    
    
    
    [ComImport]
    [Guid("F023BF91-1E65-4787-99F0-693D10311AC1")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IEFIAttribut
    {
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IEFIAttribut Copie();
    }
}
