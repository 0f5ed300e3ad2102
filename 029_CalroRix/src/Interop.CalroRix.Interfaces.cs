/*
 * Declares managed views of COM interfaces for four object types and two event dispinterfaces,
 * plus one delegate type per event method. The four object interfaces carry FDual with no
 * InterfaceType attribute, so calls from C# go through vtable slots in declaration order, while
 * the DispIds serve late-bound callers. The two event interfaces are dispatch-only and are reached
 * purely by DispId through IDispatch::Invoke. Objects are exchanged as IDispatch pointers and
 * structured values as VARIANTs held in object. Warning 1591 is switched off so the undocumented
 * public members build without missing-XML-comment warnings, and it is restored after the
 * namespace.
 */
#pragma warning disable 1591

namespace CalroRix
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// A ComImport interface with no InterfaceType attribute is treated as dual, so its first seven
    /// slots belong to IUnknown and IDispatch. The CLR therefore calls setColor through slot 7,
    /// setPosition through slot 8 and getPosition through slot 9, even though getPosition's DispId
    /// is 13.
    /// </summary>
    [TypeLibType(((short)(TypeLibTypeFlags.FDual)) | ((short)(TypeLibTypeFlags.FDispatchable)))]
    [Guid("A489FD29-EBC2-46F9-BD08-017D17F26ECD")]
    [ComImport()]
    public interface IEFIGLTexte
    {

        [DispId(2)]
        void setColor(double r, double g, double b, double alpha);

        [DispId(3)]
        void setPosition(double x, double y, double Z, int Reference);

        /// <summary>
        /// The out parameters are only written by the callee and nothing is sent in.
        /// IEFIGLTriangle's getPoint differs: its ref parameters travel both ways, so C# requires
        /// them to be assigned before the call.
        /// </summary>
        [DispId(13)]
        void getPosition(out double x, out double y, out double Z, out int Reference);

        [DispId(14)]
        void setPointsCotation(double X1, double Y1, double Z1, double X2, double Y2, double Z2);

        /// <summary>
        /// The returned IDispatch pointer arrives wrapped in object. Callers cast it to an imported
        /// interface the object supports, and a cast to one it does not support throws
        /// InvalidCastException.
        /// </summary>
        [DispId(22)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetPixelRect();

        [DispId(24)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Copie();
    }

    /// <summary>
    /// Same dual layout as IEFIGLTexte: setPoint is slot 7 and setMaterial, the sixth method, is
    /// slot 12, whatever the DispIds say.
    /// </summary>
    [TypeLibType(((short)(TypeLibTypeFlags.FDual)) | ((short)(TypeLibTypeFlags.FDispatchable)))]
    [Guid("B0922502-BFFB-4B45-B9D1-C4B33F68299F")]
    [ComImport()]
    public interface IEFIGLTriangle
    {

        /// <summary>
        /// The interface puts no range on index. Any check happens inside the COM object, and a
        /// failing HRESULT from it surfaces in C# as an exception.
        /// </summary>
        [DispId(1)]
        void setPoint(int index, double x, double y, double Z);

        [DispId(2)]
        void setColor(double r, double g, double b, double alpha);

        [DispId(3)]
        void setNormale(int index, double x, double y, double Z);

        [DispId(4)]
        void getPoint(int index, ref double x, ref double y, ref double Z);

        [DispId(5)]
        void getNormale(int index, ref double x, ref double y, ref double Z);

        /// <summary>
        /// Nine doubles are passed by position, beginning with the same r, g, b, alpha order as
        /// setColor. Swapping two arguments still compiles but sends the wrong values.
        /// </summary>
        [DispId(7)]
        void setMaterial(double r, double g, double b, double alpha, double Ambiant, double Diffuse, double Specular, double _Shininess, double Emissive);
    }

    /// <summary>
    /// For a dual interface the vtable slot follows declaration order, not DispId, so the members
    /// stand in DispId order, properties included, and nothing may be reordered.
    /// </summary>
    [TypeLibType(((short)(TypeLibTypeFlags.FDual)) | ((short)(TypeLibTypeFlags.FDispatchable)))]
    [Guid("5A88B80E-9328-4285-BDF5-7270A37BD612")]
    [ComImport()]
    public interface IEFIVue2D
    {

        /// <summary>
        /// newTrace is marshalled as an IDispatch pointer, so it must be a COM object or a managed
        /// object that can be exposed through IDispatch. drawing_mode is passed through as a plain
        /// int.
        /// </summary>
        [DispId(1)]
        void Add([MarshalAs(UnmanagedType.IDispatch)] object newTrace, int drawing_mode);

        [DispId(2)]
        void initView();

        [DispId(4)]
        void Remove([MarshalAs(UnmanagedType.IDispatch)] object Item);

        [DispId(5)]
        void Repaint();

        [DispId(6)]
        void UpdateParams();

        /// <summary>
        /// Takes floats, not doubles as the setColor methods do, so each component goes out as a
        /// 4-byte real. A double argument needs an explicit cast, which drops precision.
        /// </summary>
        [DispId(7)]
        void setBackground(float r, float g, float b);

        [DispId(8)]
        void LastView();

        [DispId(9)]
        void setActiveProfil([MarshalAs(UnmanagedType.IDispatch)] object profil);

        [DispId(10)]
        void RemoveAll();

        [DispId(11)]
        void View([MarshalAs(UnmanagedType.IDispatch)] object Rect, double surplus);

        [DispId(12)]
        int Count();

        /// <summary>
        /// Each accessor takes its own slot, getter before setter. Counting from Add at slot 7,
        /// Mode therefore occupies slots 18 and 19 and GraphView lands at slot 20, and adding or
        /// moving any member shifts every later slot.
        /// </summary>
        [DispId(13)]
        int Mode { get; set; }

        /// <summary>
        /// The four strings go out as BSTRs built by the marshaller for the call, and PictX and
        /// PictY go out as IDispatch pointers. The doubles follow a fixed order: three colour
        /// components, then the X group, then the Y group.
        /// </summary>
        [DispId(14)]
        void GraphView(double RGraphColor, double GGraphColor, double BGraphColor, 
			[MarshalAs(UnmanagedType.BStr)] string XName, 
			[MarshalAs(UnmanagedType.BStr)] string XUnit, 
			[MarshalAs(UnmanagedType.IDispatch)] object PictX, 
			double XMin, double XMax, double BigGraduationX, double SmallGraduationX, double XScale, 
			[MarshalAs(UnmanagedType.BStr)] string YName, 
			[MarshalAs(UnmanagedType.BStr)] string YUnit, 
			[MarshalAs(UnmanagedType.IDispatch)] object PictY,
			double YMin, double YMax, double BigGraduationY,
			double SmallGraduationY, double YScale);

        [DispId(15)]
        void LogLogGraphView(double RGraphColor, double GGraphColor, double BGraphColor, 
			[MarshalAs(UnmanagedType.IDispatch)] object PictX,
			double XMin, double XMax, [MarshalAs(UnmanagedType.IDispatch)] object ColGradX,  
			[MarshalAs(UnmanagedType.IDispatch)] object PictY,
			double YMin, double YMax, [MarshalAs(UnmanagedType.IDispatch)] object ColGradY); 

        [DispId(16)]
        void ViewRect(double XMin, double XMax, double YMin, double YMax);

        [DispId(17)]
        void AddSelection([MarshalAs(UnmanagedType.IDispatch)] object ObjSelection);

        [DispId(18)]
        void RemoveAllSelection();

        [DispId(19)]
        void RemoveSelection([MarshalAs(UnmanagedType.IDispatch)] object Item);

        [DispId(20)]
        bool LineAntialiasing { get; set; }

        [DispId(21)]
        bool PointAntialiasing { get; set; }

        [DispId(22)]
        bool MultiSampleAntialiasing { get; set; }

        /// <summary>
        /// Read-only, so only a getter slot is generated here.
        /// </summary>
        [DispId(23)]
        int hWnd { get; }

        /// <summary>
        /// Takes a point in double coordinates and returns an int pixel pair named Top and Left.
        /// getPoint below takes the same Top, Left pair as input and returns doubles.
        /// </summary>
        [DispId(24)]
        void getPixelPoint(double x, double y, out int Top, out int Left);

        [DispId(25)]
        void getPoint(int Top, int Left, out double x, out double y);

        [DispId(26)]
        bool DrawCursor { get; set; }

        [DispId(27)]
        void setCursorPos(double x, double y);

        /// <summary>
        /// MarshalAs Struct makes the return a VARIANT, so the object may hold a boxed value, an
        /// array or a COM object, depending on what the server stores. Callers must test its
        /// runtime type before using it.
        /// </summary>
        [DispId(28)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object getVueParams();

        [DispId(29)]
        void setGrilleColor(float r, float g, float b);

        [DispId(30)]
        bool GrilleVisible { get; set; }

        [DispId(31)]
        void setGrille(double dX, double dY);

        [DispId(32)]
        double PickSize { get; set; }

        [DispId(33)]
        bool MiddleButtonActive { get; set; }

        [DispId(34)]
        bool SelectSuperpose { get; set; }

        [DispId(35)]
        bool WindowSelection { get; set; }

        [DispId(36)]
        double PixelSize { get; }
    }

    /// <summary>
    /// Dual with no properties, so slots follow method order: VueXYp is slot 7 and
    /// setGradientColor, the thirty-fourth method, is slot 40, regardless of the gaps in the
    /// DispIds.
    /// </summary>
    [TypeLibType(((short)(TypeLibTypeFlags.FDual)) | ((short)(TypeLibTypeFlags.FDispatchable)))]
    [Guid("7EE5FC05-CA81-4AE9-A0E6-13E5BB632DE3")]
    [ComImport()]
    public interface IEFIVue3D
    {

        [DispId(1)]
        void VueXYp(double surplus);

        [DispId(2)]
        void VueXYm(double surplus);

        [DispId(3)]
        void VueXZp(double surplus);

        [DispId(4)]
        void VueXZm(double surplus);

        [DispId(5)]
        void VueYZp(double surplus);

        [DispId(6)]
        void VueYZm(double surplus);

        [DispId(7)]
        void TranslateH(double h);

        [DispId(8)]
        void TranslateV(double V);

        [DispId(9)]
        void TranslateP(double p);

        [DispId(10)]
        void Zoom(double coeff);

        [DispId(11)]
        void RotateA(double angle);

        [DispId(12)]
        void RotateH(double angle);

        [DispId(13)]
        void RotateV(double angle);

        [DispId(15)]
        void initView(double surplus);

        [DispId(16)]
        void Add([MarshalAs(UnmanagedType.IDispatch)] object newTrace, int drawing_mode);

        [DispId(17)]
        void Remove([MarshalAs(UnmanagedType.IDispatch)] object Item);

        [DispId(18)]
        void Repaint();

        [DispId(19)]
        void UpdateParams();

        [DispId(20)]
        void LastView();

        [DispId(21)]
        void RemoveAll();

        [DispId(22)]
        void ZoomTotal(double surplus);

        [DispId(23)]
        int Count();

        [DispId(24)]
        void EditAmbiantLight();

        [DispId(29)]
        double getWindowScale();

        [DispId(30)]
        void VueTournage(double surplus);

        [DispId(31)]
        void setBackground(float r, float g, float b);

        [DispId(36)]
        void AddSelection([MarshalAs(UnmanagedType.IDispatch)] object ObjSelection);

        /// <summary>
        /// Both Plan and the result are VARIANTs. x and y are int pixel values, unlike the double
        /// coordinates taken by setCursorPos.
        /// </summary>
        [DispId(38)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object getPixelPlanIntersection(int x, int y, [MarshalAs(UnmanagedType.Struct)] object Plan);

        [DispId(40)]
        void setCursorPos(double x, double y, double Z);

        [DispId(42)]
        void setViewBox([MarshalAs(UnmanagedType.IDispatch)] object Box);

        /// <summary>
        /// Returns a VARIANT for the pixel position x, y, so the same runtime type checks apply as
        /// for getPixelPlanIntersection.
        /// </summary>
        [DispId(43)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object getSelectionUnderMouse(int x, int y);

        [DispId(44)]
        void RemoveAllSelection();

        [DispId(45)]
        void RemoveSelection([MarshalAs(UnmanagedType.IDispatch)] object Item);

        [DispId(51)]
        void setGradientColor(float r, float g, float b);
    }

    /// <summary>
    /// Dispatch-only: calls arrive through IDispatch::Invoke keyed by DispId, so declaration order
    /// does not matter here. Each DispId and parameter list must still match what the source
    /// invokes.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("BF6B1F26-65C8-414F-8504-0C4F41D723C2")]
    [ComImport()]
    public interface _IEFIVue2DEvents
    {

		/// <summary>
		/// The 2D events report positions as doubles, while the 3D events report them as ints.
		/// button and Key arrive as plain ints.
		/// </summary>
		[DispId(1)]
		void MouseDown(int button, double x, double y);
        
		[DispId(2)]
		void PlusProche(double t, [MarshalAs(UnmanagedType.IDispatch)] object PC, [MarshalAs(UnmanagedType.IDispatch)] object PP, [MarshalAs(UnmanagedType.IDispatch)] object V, [MarshalAs(UnmanagedType.IDispatch)] object A);
        
		[DispId(3)]
		void MouseMove(double x, double y);
        
		[DispId(4)]
		void MouseUp(int button, double x, double y);
        
		[DispId(5)]
		void MouseSelection([MarshalAs(UnmanagedType.Struct)] object Selection);
        
		[DispId(6)]
		void MouseOn([MarshalAs(UnmanagedType.Struct)] object M_On);
        
		[DispId(7)]
		void MouseSelectionDblClick([MarshalAs(UnmanagedType.Struct)] object M_On);
        
		[DispId(8)]
		void MouseLeave();
        
		[DispId(9)]
		void MouseSelection2(int Key, double x, double y, [MarshalAs(UnmanagedType.Struct)] object Selection);
        
		[DispId(10)]
		void WindowSelection(int Key, [MarshalAs(UnmanagedType.Struct)] object Rect, [MarshalAs(UnmanagedType.Struct)] object Selection);
        
		[DispId(11)]
		void MouseOn2(int Key, double x, double y, [MarshalAs(UnmanagedType.Struct)] object Selection);
    }
    /// <summary>
    /// Each delegate below has the same parameter list as the like-named method of
    /// _IEFIVue2DEvents, so a change to one must be made to the other. ComVisible(false) keeps the
    /// delegate types out of what COM sees.
    /// </summary>
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_MouseDownEventHandler(int button, double x, double y);
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_PlusProcheEventHandler(double t, [MarshalAs(UnmanagedType.IDispatch)] object PC, [MarshalAs(UnmanagedType.IDispatch)] object PP, [MarshalAs(UnmanagedType.IDispatch)] object V, [MarshalAs(UnmanagedType.IDispatch)] object A);
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_MouseMoveEventHandler(double x, double y);
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_MouseUpEventHandler(int button, double x, double y);
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_MouseSelectionEventHandler([MarshalAs(UnmanagedType.Struct)] object Selection);
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_MouseOnEventHandler([MarshalAs(UnmanagedType.Struct)] object M_On);
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_MouseSelectionDblClickEventHandler([MarshalAs(UnmanagedType.Struct)] object M_On);
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_MouseLeaveEventHandler();
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_MouseSelection2EventHandler(int Key, double x, double y, [MarshalAs(UnmanagedType.Struct)] object Selection);
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_WindowSelectionEventHandler(int Key, [MarshalAs(UnmanagedType.Struct)] object Rect, [MarshalAs(UnmanagedType.Struct)] object Selection);
    [ComVisible(false)]    
    public delegate void _IEFIVue2DEvents_MouseOn2EventHandler(int Key, double x, double y, [MarshalAs(UnmanagedType.Struct)] object Selection);
    /// <summary>
    /// Follows the same dispatch-only rule as _IEFIVue2DEvents. MouseMove here also carries a Key
    /// value, and WindowSelection passes a Box VARIANT where the 2D version passes Rect.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("7382F1D3-6AF2-46B5-813E-4F94F43613E1")]
    [ComImport()]
    public interface _IEFIVue3DEvents
    {

		[DispId(1)]
		void MouseDown(int button, int x, int y);
        
		[DispId(2)]
		void MouseMove(int Key, int x, int y);
        
		[DispId(3)]
		void MouseSelection(int Key, int x, int y, [MarshalAs(UnmanagedType.Struct)] object Selection);
        
		[DispId(4)]
		void MouseOn(int Key, int x, int y, [MarshalAs(UnmanagedType.Struct)] object Selection);
        
		[DispId(5)]
		void MouseUp(int button, int x, int y);
        
		[DispId(6)]
		void WindowSelection(int Key, [MarshalAs(UnmanagedType.Struct)] object Box, [MarshalAs(UnmanagedType.Struct)] object Selection);
    }
    /// <summary>
    /// One delegate per method of _IEFIVue3DEvents with identical parameters, including the int
    /// coordinates, so both must change together.
    /// </summary>
    [ComVisible(false)]    
    public delegate void _IEFIVue3DEvents_MouseDownEventHandler(int button, int x, int y);
    [ComVisible(false)]    
    public delegate void _IEFIVue3DEvents_MouseMoveEventHandler(int Key, int x, int y);
    [ComVisible(false)]    
    public delegate void _IEFIVue3DEvents_MouseSelectionEventHandler(int Key, int x, int y, [MarshalAs(UnmanagedType.Struct)] object Selection);
    [ComVisible(false)]    
    public delegate void _IEFIVue3DEvents_MouseOnEventHandler(int Key, int x, int y, [MarshalAs(UnmanagedType.Struct)] object Selection);
    [ComVisible(false)]    
    public delegate void _IEFIVue3DEvents_MouseUpEventHandler(int button, int x, int y);
    [ComVisible(false)]    
    public delegate void _IEFIVue3DEvents_WindowSelectionEventHandler(int Key, [MarshalAs(UnmanagedType.Struct)] object Box, [MarshalAs(UnmanagedType.Struct)] object Selection);
}

#pragma warning restore 1591
