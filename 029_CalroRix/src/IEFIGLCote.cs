/*
 * Declares a dual, non-extensible COM interface. Its object is coloured with alpha and positioned
 * with an extra int reference. It is defined by two points plus direction and normal vectors, can
 * report a pixel rectangle for a given view object, and draws either normally or for GL selection.
 * Members map to vtable slots in declaration order.
 */
namespace CalroRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    [ComImport, Guid("6BCF185C-242D-4CBC-8C91-01778664F05D"), TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IEFIGLCote
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void setColor(double r, double g, double b, double alpha);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void setPosition(double x, double y, double Z, int Reference);
        [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void getPosition(out double x, out double y, out double Z, out int Reference);
        [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void setPointsCotation(double X1, double Y1, double Z1, double X2, double Y2, double Z2);
        [DispId(0x12), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.IDispatch)]
        object GetPixelRect([MarshalAs(UnmanagedType.IDispatch)] object pEFI_SWModelView);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(20)]
        void setDirectionCotation(double x, double y, double Z);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15)]
        void setNormaleCotation(double x, double y, double Z);
        [DispId(0x18), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void setPictureTransparentColor(int r, int g, int b);
        [DispId(0x23), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DrawForGLSelection();
        [DispId(0x24), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Draw();
    }
}
