/*
 * Declares a dual COM interface, callable through its vtable or by dispatch id. It sizes a
 * context, adds objects to it, and writes the result to image files or returns it as an
 * IPictureDisp. Members of a ComImport interface map to vtable slots in declaration order, so
 * reordering them breaks early-bound calls.
 */
namespace CalroRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), Guid("2230FEB8-EF83-4999-9FA1-D96CBDC01B3A")]
    public interface IEFI2DGLBitmapContext
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void ViewRect([MarshalAs(UnmanagedType.IDispatch)] object Rect, double surplus);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Add([MarshalAs(UnmanagedType.IDispatch)] object newTrace, int Mode);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        void CreateBitmap([MarshalAs(UnmanagedType.BStr)] string Filename);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        int CreateContexte(int W, int h);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CreateJPG([MarshalAs(UnmanagedType.BStr)] string TempBMPFile, [MarshalAs(UnmanagedType.BStr)] string JPGFile, int JPEGQuality);
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CreateGIF([MarshalAs(UnmanagedType.BStr)] string TempBMPFile, [MarshalAs(UnmanagedType.BStr)] string GIFFile);
        [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CreatePNG([MarshalAs(UnmanagedType.BStr)] string TempBMPFile, [MarshalAs(UnmanagedType.BStr)] string PNGFile);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)][return: MarshalAs(UnmanagedType.Interface), ComAliasName("stdole.IPictureDisp")]
        stdole.IPictureDisp GetPictureDisp();
    }
}
