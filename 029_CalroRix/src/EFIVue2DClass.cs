/*
 * Exposes a COM coclass to managed code. The runtime creates the native object from the class
 * Guid. Each extern method has no managed body, so a call goes to the native member with the
 * matching dispatch id. Object parameters cross as IDispatch pointers, strings as BSTRs, and the
 * getVueParams result as a VARIANT. Events come from the source interface named in
 * ComSourceInterfaces and reach managed handlers through the _IEFIVue2DEvents_Event interface that
 * the class implements.
 */
namespace CalroRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("A603C9D1-AB21-4CAA-8663-547ECA993436")]
    [ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("CalroRix._IEFIVue2DEvents\0\0"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public partial class EFIVue2DClass : IEFIVue2D, EFIVue2D, _IEFIVue2DEvents_Event
    {
        /// <summary>
        /// Each DispId is the native object's own member id for late-bound calls. Changing one
        /// sends such calls to a different member or makes them fail. The object passed to Add,
        /// Remove or setActiveProfil must be a dispatch object, because the marshaller passes it as
        /// an IDispatch pointer.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Add([MarshalAs(UnmanagedType.IDispatch)] object newTrace, int drawing_mode);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void initView();
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Remove([MarshalAs(UnmanagedType.IDispatch)] object Item);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Repaint();
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void UpdateParams();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
        public virtual extern void setBackground(float r, float g, float b);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        public virtual extern void LastView();
        [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void setActiveProfil([MarshalAs(UnmanagedType.IDispatch)] object profil);
        [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RemoveAll();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)]
        public virtual extern void View([MarshalAs(UnmanagedType.IDispatch)] object Rect, double surplus);
        [DispId(12), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int Count();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)]
        public virtual extern void GraphView(double RGraphColor, double GGraphColor, double BGraphColor, [MarshalAs(UnmanagedType.BStr)] string XName, [MarshalAs(UnmanagedType.BStr)] string XUnit, [MarshalAs(UnmanagedType.IDispatch)] object PictX, double XMin, double XMax, double BigGraduationX, double SmallGraduationX, double XScale, [MarshalAs(UnmanagedType.BStr)] string YName, [MarshalAs(UnmanagedType.BStr)] string YUnit, [MarshalAs(UnmanagedType.IDispatch)] object PictY, double YMin, double YMax, double BigGraduationY, double SmallGraduationY, double YScale);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(15)]
        public virtual extern void LogLogGraphView(double RGraphColor, double GGraphColor, double BGraphColor, [MarshalAs(UnmanagedType.IDispatch)] object PictX, double XMin, double XMax, [MarshalAs(UnmanagedType.IDispatch)] object ColGradX, [MarshalAs(UnmanagedType.IDispatch)] object PictY, double YMin, double YMax, [MarshalAs(UnmanagedType.IDispatch)] object ColGradY);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10)]
        public virtual extern void ViewRect(double XMin, double XMax, double YMin, double YMax);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x11)]
        public virtual extern void AddSelection([MarshalAs(UnmanagedType.IDispatch)] object ObjSelection);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x12)]
        public virtual extern void RemoveAllSelection();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x13)]
        public virtual extern void RemoveSelection([MarshalAs(UnmanagedType.IDispatch)] object Item);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x18)]
        public virtual extern void getPixelPoint(double x, double y, out int Top, out int Left);
        [DispId(0x19), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void getPoint(int Top, int Left, out double x, out double y);
        [DispId(0x1b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void setCursorPos(double x, double y);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1c)][return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object getVueParams();
        [DispId(0x1d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void setGrilleColor(float r, float g, float b);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1f)]
        public virtual extern void setGrille(double dX, double dY);
    }
}
