/*
 * Declares a dual COM interface with the same Add, bitmap and image-file members as the 2D
 * context. It adds view parameters, RemoveAll and a gradient colour. FNonExtensible marks that its
 * dispatch interface exposes only the members listed here. Members map to vtable slots in
 * declaration order, so they must not be reordered.
 */
namespace CalroRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("F3037FE0-DB57-45B4-B5C2-A33F8E820EBD"), TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IEFI3DGLBitmapContext
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Add([MarshalAs(UnmanagedType.IDispatch)] object NewObject, int Mode);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CreateBitmap([MarshalAs(UnmanagedType.BStr)] string Filename);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        int CreateContext(int W, int h);
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CreateJPG([MarshalAs(UnmanagedType.BStr)] string TempBMPFile, [MarshalAs(UnmanagedType.BStr)] string JPGFile, int JPEGQuality);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        void ViewParams([MarshalAs(UnmanagedType.IDispatch)] object Box, double surplus, [MarshalAs(UnmanagedType.Struct)] ref object XFormView);
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CreateGIF([MarshalAs(UnmanagedType.BStr)] string TempBMPFile, [MarshalAs(UnmanagedType.BStr)] string GIFFile);
        [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CreatePNG([MarshalAs(UnmanagedType.BStr)] string TempBMPFile, [MarshalAs(UnmanagedType.BStr)] string PNGFile);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)][return: MarshalAs(UnmanagedType.Interface), ComAliasName("stdole.IPictureDisp")]
        stdole.IPictureDisp GetPictureDisp();
        [DispId(0x10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RemoveAll();
        [DispId(0x12), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void setGradientColor(float r, float g, float b);
    }
}
