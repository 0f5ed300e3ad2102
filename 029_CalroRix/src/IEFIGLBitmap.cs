/*
 * Declares a dual COM interface for a bitmap object that is positioned in three coordinates, given
 * a transparent colour as three ints and an origin, and can be copied. Members map to vtable slots
 * in declaration order.
 */
namespace CalroRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("E5EAD2D8-B070-4660-859D-715F67AA46F8"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IEFIGLBitmap
    {
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void setPosition(double x, double y, double Z);
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void setTransparentColor(int r, int g, int b);
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void setOrigine(double x, double y);
        [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.IDispatch)]
        object Copie();
        [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void getPosition(ref double x, ref double y, ref double Z);
    }
}
