/*
 * Declares managed wrappers for several COM classes, plus an event provider that connects .NET
 * handlers to a COM connection point. The wrapper classes hold no managed state. Their extern
 * members have no bodies, so each call is forwarded to the COM instance created for the wrapper.
 * The provider shares one connection point and one list of sink helpers across its six events. The
 * first add_ call looks up the connection point through a weakly held container. Each add_ advises
 * a new helper and keeps its cookie, and each remove_ unadvises one matching helper, releasing the
 * connection point when the list empties. Compiler warning CS1591 for missing XML comments is
 * switched off here and restored after the namespace.
 */
#pragma warning disable 1591

namespace CalroRix
{
    /// <summary>
    /// ComImport with this Guid makes constructing the class create the COM object registered under
    /// that class ID. TypeLibType 2 is TypeLibTypeFlags.FCanCreate. ClassInterfaceType.None means
    /// no class interface is generated, so the object is reached only through the interfaces listed
    /// after the base type.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("33D72E01-E6AB-4EBA-AB56-75554A09E4A6")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class EFI2DGLBitmapContextClass : EFI2DGLBitmapContext, IEFI2DGLBitmapContext
    {
        /// <summary>
        /// With InternalCall on an extern member, the runtime routes the call to the COM object,
        /// and the DispId must match the COM type library. Rect is marshaled as an IDispatch
        /// pointer, so any COM-visible object compiles here; what the callee accepts is decided on
        /// the COM side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public extern virtual void ViewRect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object Rect, double surplus);

        /// <summary>
        /// newTrace goes over as an IDispatch pointer and Mode as a plain 32-bit integer, with no
        /// check in the wrapper. Valid Mode values are whatever the COM implementation accepts.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public extern virtual void Add([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object newTrace, int Mode);

        /// <summary>
        /// Filename is marshaled as a BSTR; a null string is passed as a null BSTR rather than an
        /// empty one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public extern virtual void CreateBitmap([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string Filename);

        /// <summary>
        /// This class spells the member CreateContexte at DispId 4, while the 3D context spells it
        /// CreateContext at DispId 3. Code that handles both classes must use each exact name. The
        /// int result is returned unchanged from COM.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public extern virtual int CreateContexte(int W, int h);

        /// <summary>
        /// Both paths are marshaled as BSTRs and JPEGQuality as a plain int. The wrapper applies no
        /// range check, so any quality value reaches the COM method as given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public extern virtual void CreateJPG([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string TempBMPFile, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string JPGFile, int JPEGQuality);

        /// <summary>
        /// Marshaled like CreateJPG but with no quality argument.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public extern virtual void CreateGIF([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string TempBMPFile, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string GIFFile);

        /// <summary>
        /// Same marshaling as CreateGIF, with the output path as the second BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public extern virtual void CreatePNG([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string TempBMPFile, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string PNGFile);

        /// <summary>
        /// The returned COM interface pointer is exposed as stdole.IPictureDisp, the OLE picture
        /// type. ComAliasName only records the type-library alias and does not change how the
        /// pointer is marshaled.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [return: System.Runtime.InteropServices.ComAliasNameAttribute("stdole.IPictureDisp")]
        public extern virtual stdole.IPictureDisp GetPictureDisp();
    }

    /// <summary>
    /// Declared the same way as the 2D context class, but its DispIds do not line up with that
    /// class. Here Add is 1, CreateBitmap 2 and CreateContext 3, while in the 2D class they are 2,
    /// 3 and 4. Late-bound callers that invoke by ID cannot treat the two classes alike.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("0E306EE7-E505-4D66-B49E-4436FFDF1AD9")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class EFI3DGLBitmapContextClass : EFI3DGLBitmapContext, IEFI3DGLBitmapContext
    {
        /// <summary>
        /// NewObject is passed as an IDispatch pointer and Mode as an int, both without checks in
        /// the wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public extern virtual void Add([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object NewObject, int Mode);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public extern virtual void CreateBitmap([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string Filename);

        /// <summary>
        /// Returns the int produced by the COM method; W and h pass through unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public extern virtual int CreateContext(int W, int h);

        /// <summary>
        /// Same signature as the 2D class's CreateJPG, but at DispId 4 instead of 5.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public extern virtual void CreateJPG([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string TempBMPFile, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string JPGFile, int JPEGQuality);

        /// <summary>
        /// XFormView is a VARIANT passed by reference, because UnmanagedType.Struct applies to an
        /// object parameter. The COM method can read the caller's value and also replace it, so
        /// after the call the variable may hold a different boxed value or object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public extern virtual void ViewParams([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object Box, double surplus, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object XFormView);

        /// <summary>
        /// Same marshaling as the 2D class's CreateGIF, at the same DispId 6.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public extern virtual void CreateGIF([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string TempBMPFile, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string GIFFile);

        /// <summary>
        /// Same marshaling as the 2D class's CreatePNG, at the same DispId 7.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public extern virtual void CreatePNG([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string TempBMPFile, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string PNGFile);

        /// <summary>
        /// Returns the picture as stdole.IPictureDisp, as in the 2D context class.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [return: System.Runtime.InteropServices.ComAliasNameAttribute("stdole.IPictureDisp")]
        public extern virtual stdole.IPictureDisp GetPictureDisp();

        /// <summary>
        /// DispIds jump from 8 to 16 and then 18. The numbers must match the COM type library, so
        /// they must not be renumbered to close the gaps.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        public extern virtual void RemoveAll();

        /// <summary>
        /// r, g and b are single-precision floats here, while the setColor members below take
        /// doubles. Double arguments therefore need an explicit cast to call this member.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public extern virtual void setGradientColor(float r, float g, float b);
    }

    /// <summary>
    /// COM class wrapper declared like the context classes above, with its own class ID.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("8545AB8B-EEEF-4E26-AD50-5C744143D1B8")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class EFIGLBitmapClass : EFIGLBitmap, IEFIGLBitmap
    {
        /// <summary>
        /// x, y and Z are doubles passed by value; DispIds in this class run 2, 3, 6, 9, 10.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public extern virtual void setPosition(double x, double y, double Z);

        /// <summary>
        /// Color components here are ints, unlike the double components of the setColor members in
        /// the other classes. No range is enforced by the wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public extern virtual void setTransparentColor(int r, int g, int b);

        /// <summary>
        /// Takes only x and y, with no Z value, unlike setPosition.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public extern virtual void setOrigine(double x, double y);

        /// <summary>
        /// The result comes back as a late-bound object marshaled from IDispatch. Casting it to a
        /// COM interface performs a QueryInterface and throws InvalidCastException if the interface
        /// is not supported.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public extern virtual object Copie();

        /// <summary>
        /// The parameters are ref, so the caller must initialize x, y and Z before the call. The
        /// COM method writes the position back through them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public extern virtual void getPosition(ref double x, ref double y, ref double Z);
    }

    /// <summary>
    /// COM class wrapper with the same attribute pattern as the classes above.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("879D6D5E-C41A-41EB-A172-609132C0A7A7")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class EFIGLCoteClass : EFIGLCote, IEFIGLCote
    {
        /// <summary>
        /// Takes four double components including alpha; the wrapper does not clamp them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public extern virtual void setColor(double r, double g, double b, double alpha);

        /// <summary>
        /// Reference is an int passed alongside the coordinates; getPosition returns the same four
        /// values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public extern virtual void setPosition(double x, double y, double Z, int Reference);

        /// <summary>
        /// These are out parameters, unlike the ref parameters of EFIGLBitmapClass.getPosition, so
        /// the caller need not initialize them before the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public extern virtual void getPosition(out double x, out double y, out double Z, out int Reference);

        /// <summary>
        /// Takes two 3D points as six doubles, in the order X1, Y1, Z1, X2, Y2, Z2.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public extern virtual void setPointsCotation(double X1, double Y1, double Z1, double X2, double Y2, double Z2);

        /// <summary>
        /// Takes a view object as an IDispatch pointer and returns another IDispatch object.
        /// EFIGLTexteClass.GetPixelRect has no parameter, so the two are not interchangeable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public extern virtual object GetPixelRect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pEFI_SWModelView);

        /// <summary>
        /// Three doubles passed by value at DispId 20.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        public extern virtual void setDirectionCotation(double x, double y, double Z);

        /// <summary>
        /// Same shape as setDirectionCotation, at DispId 21.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        public extern virtual void setNormaleCotation(double x, double y, double Z);

        /// <summary>
        /// Integer color components, like EFIGLBitmapClass.setTransparentColor.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        public extern virtual void setPictureTransparentColor(int r, int g, int b);

        /// <summary>
        /// Takes no arguments and returns nothing; all effects happen inside the COM object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(35)]
        public extern virtual void DrawForGLSelection();

        /// <summary>
        /// Parameterless like DrawForGLSelection, but at DispId 36.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(36)]
        public extern virtual void Draw();
    }

    /// <summary>
    /// COM class wrapper with the same attribute pattern as the classes above.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("25566B3C-7D7C-4327-B44E-FAAB860FBDDA")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class EFIGLTexteClass : EFIGLTexte, IEFIGLTexte
    {
        /// <summary>
        /// Same signature as EFIGLCoteClass.setColor, but at DispId 2 instead of 1.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public extern virtual void setColor(double r, double g, double b, double alpha);

        /// <summary>
        /// Same four values that getPosition returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public extern virtual void setPosition(double x, double y, double Z, int Reference);

        /// <summary>
        /// out parameters, so the caller need not initialize them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public extern virtual void getPosition(out double x, out double y, out double Z, out int Reference);

        /// <summary>
        /// Six doubles forming two 3D points, passed at DispId 14.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public extern virtual void setPointsCotation(double X1, double Y1, double Z1, double X2, double Y2, double Z2);

        /// <summary>
        /// Takes no arguments, unlike EFIGLCoteClass.GetPixelRect, and returns an IDispatch object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public extern virtual object GetPixelRect();

        /// <summary>
        /// Returns an IDispatch object; cast it to the needed interface, which performs a
        /// QueryInterface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public extern virtual object Copie();
    }

    /// <summary>
    /// COM class wrapper with the same attribute pattern as the classes above.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("F37842E7-BDAC-4EFA-9776-DF7758D0CC02")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class EFIGLTriangleClass : EFIGLTriangle, IEFIGLTriangle
    {
        /// <summary>
        /// index is passed to COM unchecked, so which values are valid is decided by the COM
        /// object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public extern virtual void setPoint(int index, double x, double y, double Z);

        /// <summary>
        /// Four double components including alpha.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public extern virtual void setColor(double r, double g, double b, double alpha);

        /// <summary>
        /// Uses the same index scheme as setPoint and is read back through getNormale.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public extern virtual void setNormale(int index, double x, double y, double Z);

        /// <summary>
        /// x, y and Z are ref, so they must be initialized before the call; the COM method writes
        /// the point back into them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public extern virtual void getPoint(int index, ref double x, ref double y, ref double Z);

        /// <summary>
        /// Same ref pattern as getPoint.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public extern virtual void getNormale(int index, ref double x, ref double y, ref double Z);

        /// <summary>
        /// Nine doubles passed by value in the declared order. Swapping arguments compiles without
        /// error, because every parameter has the same type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public extern virtual void setMaterial(double r, double g, double b, double alpha, double Ambiant, double Diffuse, double Specular, double _Shininess, double Emissive);
    }

    internal  sealed partial class _IEFIVue3DEvents_EventProvider: CalroRix._IEFIVue3DEvents_Event, System.IDisposable
    {
#region Local variables

        /// <summary>
        /// Held weakly, with trackResurrection false, so the provider does not keep the event
        /// source alive. Init reads Target only when the first handler is added, or again after the
        /// last one was removed.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;

        /// <summary>
        /// Holds one sink helper per added handler, in the order they were added. It is null before
        /// the first add and again after the last removal.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// A null value here marks the provider as not connected. Each add_ checks it to decide
        /// whether Init must run.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

#endregion
        /// <summary>
        /// Looks up the connection point for the event interface and starts an empty helper list.
        /// Each add_ calls it while holding lock(this), only when m_ConnectionPoint is null.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp;
            System.Guid guid;
            byte[] guidBytes;

            // These 16 bytes form the interface identifier that FindConnectionPoint looks up. The
            // Guid(byte[]) constructor requires exactly 16 bytes.
            guidBytes = new byte[]{211, 241, 130, 115, 242, 106, 181, 70, 129, 62, 79, 148, 244, 54, 19, 225};
            guid = new System.Guid(guidBytes);

            ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref guid, out tmp);

            // The result arrives through the out variable and is stored only after the call
            // returns. If FindConnectionPoint throws, m_ConnectionPoint stays null and the next
            // add_ tries Init again.
            m_ConnectionPoint = tmp;

            // A new list is created each time Init runs, which happens only when the connection
            // point is null.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Every call advises a new sink helper. Adding the same delegate twice therefore creates
        /// two separate connections, and each must be removed by its own remove_MouseDown call.
        /// </summary>
        public void add_MouseDown(CalroRix._IEFIVue3DEvents_MouseDownEventHandler NewEvent)
        {
            // All add_ and remove_ methods lock the same object, because they share the helper
            // list and the connection point.
            lock (this)
            {
                CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                int cookie;

                // The connection point is created lazily, on the first subscription or after a
                // full teardown.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }


                sinkHelper = new CalroRix._IEFIVue3DEvents_SinkHelper();

                // Advise registers the helper as a sink and returns a cookie that identifies this
                // one connection.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);

                // The cookie is kept on the helper so the remove method can unadvise exactly this
                // connection later.
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseDownDelegate = NewEvent;

                // Appended at the end, so remove_ finds the earliest matching subscription first.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes at most one subscription: the first helper whose MouseDown delegate equals
        /// EventDelegate. Delegate equality compares target and method, so a newly built delegate
        /// to the same method matches. A delegate that was never added, or a call made before any
        /// add, changes nothing.
        /// </summary>
        public void remove_MouseDown(CalroRix._IEFIVue3DEvents_MouseDownEventHandler EventDelegate)
        {
            lock (this)
            {
                // The list is null before the first add and after the last removal, so there is
                // nothing to remove in those states.
                if (m_aEventSinkHelpers != null)
                {
                    CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                    int eventItem;
                    int eventCount;

                    // The count is read before any removal. The loop breaks right after RemoveAt,
                    // so indices never shift while it runs.
                    eventCount = m_aEventSinkHelpers.Count;

                    for (eventItem = 0; eventItem < eventCount; eventItem++)
                    {
                        sinkHelper = (CalroRix._IEFIVue3DEvents_SinkHelper) m_aEventSinkHelpers[eventItem];

                        // Helpers created by other add_ methods leave this delegate null and are
                        // skipped.
                        if (sinkHelper.m_MouseDownDelegate != null)
                        {
                            if (sinkHelper.m_MouseDownDelegate.Equals(EventDelegate))
                            {
                                // The helper is taken out of the list before Unadvise. If Unadvise
                                // throws, the list no longer contains it.
                                m_aEventSinkHelpers.RemoveAt(eventItem);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // eventCount is the size before RemoveAt, so a value of 1 or less
                                // means the list has just become empty. Example: with one
                                // MouseDown and one MouseUp helper, removing MouseDown sees 2 and
                                // keeps the connection point, and removing MouseUp later sees 1
                                // and releases it.
                                if (eventCount <= 1)
                                {
                                    // After the release, both fields are cleared so the next add_
                                    // runs Init and builds a new connection point and list.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                // Only one subscription is removed per call, even if more helpers
                                // hold an equal delegate.
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same subscribe steps as add_MouseDown; only the MouseMove slot of the new helper is
        /// filled.
        /// </summary>
        public void add_MouseMove(CalroRix._IEFIVue3DEvents_MouseMoveEventHandler NewEvent)
        {
            // Uses the same lock as the other events, because the list and connection point are
            // shared.
            lock (this)
            {
                CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                int cookie;

                // The first subscription of any event type triggers Init.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }


                // Each helper carries exactly one delegate, so a helper created here matches only
                // remove_MouseMove.
                sinkHelper = new CalroRix._IEFIVue3DEvents_SinkHelper();

                // The cookie returned here is later passed to Unadvise.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);

                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseMoveDelegate = NewEvent;

                // Added to the list shared by all six events.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Finds the first helper with an equal MouseMove delegate and unadvises it.
        /// </summary>
        public void remove_MouseMove(CalroRix._IEFIVue3DEvents_MouseMoveEventHandler EventDelegate)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                    int eventItem;
                    int eventCount;

                    // The snapshot is safe because the loop ends as soon as one item is removed.
                    eventCount = m_aEventSinkHelpers.Count;

                    for (eventItem = 0; eventItem < eventCount; eventItem++)
                    {
                        sinkHelper = (CalroRix._IEFIVue3DEvents_SinkHelper) m_aEventSinkHelpers[eventItem];

                        // Helpers for other events have a null MouseMove delegate and are passed
                        // over.
                        if (sinkHelper.m_MouseMoveDelegate != null)
                        {
                            if (sinkHelper.m_MouseMoveDelegate.Equals(EventDelegate))
                            {
                                m_aEventSinkHelpers.RemoveAt(eventItem);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Teardown happens only when this was the last helper of any event
                                // type, not just the last MouseMove helper.
                                if (eventCount <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same subscribe steps as the other add_ methods, storing the delegate in the
        /// MouseSelection slot.
        /// </summary>
        public void add_MouseSelection(CalroRix._IEFIVue3DEvents_MouseSelectionEventHandler NewEvent)
        {
            lock (this)
            {
                CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                int cookie;

                // Lazy connection, as in the other add_ methods.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }


                sinkHelper = new CalroRix._IEFIVue3DEvents_SinkHelper();

                // One Advise per subscription, so each added handler holds its own cookie.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);

                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseSelectionDelegate = NewEvent;

                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the earliest helper whose MouseSelection delegate is equal to EventDelegate.
        /// </summary>
        public void remove_MouseSelection(CalroRix._IEFIVue3DEvents_MouseSelectionEventHandler EventDelegate)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                    int eventItem;
                    int eventCount;

                    eventCount = m_aEventSinkHelpers.Count;

                    // A linear scan: cost grows with the total number of helpers across all
                    // events.
                    for (eventItem = 0; eventItem < eventCount; eventItem++)
                    {
                        sinkHelper = (CalroRix._IEFIVue3DEvents_SinkHelper) m_aEventSinkHelpers[eventItem];

                        if (sinkHelper.m_MouseSelectionDelegate != null)
                        {
                            if (sinkHelper.m_MouseSelectionDelegate.Equals(EventDelegate))
                            {
                                m_aEventSinkHelpers.RemoveAt(eventItem);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Releases the connection point only when the shared list has just
                                // become empty.
                                if (eventCount <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same subscribe steps, storing the delegate in the MouseOn slot.
        /// </summary>
        public void add_MouseOn(CalroRix._IEFIVue3DEvents_MouseOnEventHandler NewEvent)
        {
            lock (this)
            {
                CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                int cookie;

                if (m_ConnectionPoint == null)
                {
                    Init();
                }


                sinkHelper = new CalroRix._IEFIVue3DEvents_SinkHelper();

                // If Advise throws, the helper is never added to the list, so nothing remains to
                // unadvise.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);

                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseOnDelegate = NewEvent;

                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the earliest helper with an equal MouseOn delegate; later duplicates stay
        /// connected.
        /// </summary>
        public void remove_MouseOn(CalroRix._IEFIVue3DEvents_MouseOnEventHandler EventDelegate)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                    int eventItem;
                    int eventCount;

                    eventCount = m_aEventSinkHelpers.Count;

                    for (eventItem = 0; eventItem < eventCount; eventItem++)
                    {
                        sinkHelper = (CalroRix._IEFIVue3DEvents_SinkHelper) m_aEventSinkHelpers[eventItem];

                        if (sinkHelper.m_MouseOnDelegate != null)
                        {
                            if (sinkHelper.m_MouseOnDelegate.Equals(EventDelegate))
                            {
                                m_aEventSinkHelpers.RemoveAt(eventItem);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // eventCount counts helpers of every event type, so MouseOn
                                // handlers alone do not decide teardown.
                                if (eventCount <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same subscribe steps, storing the delegate in the MouseUp slot.
        /// </summary>
        public void add_MouseUp(CalroRix._IEFIVue3DEvents_MouseUpEventHandler NewEvent)
        {
            lock (this)
            {
                CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                int cookie;

                if (m_ConnectionPoint == null)
                {
                    Init();
                }


                sinkHelper = new CalroRix._IEFIVue3DEvents_SinkHelper();

                // Each call opens a separate COM connection for this handler.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);

                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseUpDelegate = NewEvent;

                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the earliest helper with an equal MouseUp delegate.
        /// </summary>
        public void remove_MouseUp(CalroRix._IEFIVue3DEvents_MouseUpEventHandler EventDelegate)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                    int eventItem;
                    int eventCount;

                    eventCount = m_aEventSinkHelpers.Count;

                    for (eventItem = 0; eventItem < eventCount; eventItem++)
                    {
                        sinkHelper = (CalroRix._IEFIVue3DEvents_SinkHelper) m_aEventSinkHelpers[eventItem];

                        if (sinkHelper.m_MouseUpDelegate != null)
                        {
                            if (sinkHelper.m_MouseUpDelegate.Equals(EventDelegate))
                            {
                                m_aEventSinkHelpers.RemoveAt(eventItem);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Teardown condition shared with the other remove_ methods: the
                                // list held at most one helper before this removal.
                                if (eventCount <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same subscribe steps, storing the delegate in the WindowSelection slot.
        /// </summary>
        public void add_WindowSelection(CalroRix._IEFIVue3DEvents_WindowSelectionEventHandler NewEvent)
        {
            lock (this)
            {
                CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                int cookie;

                if (m_ConnectionPoint == null)
                {
                    Init();
                }


                sinkHelper = new CalroRix._IEFIVue3DEvents_SinkHelper();

                // The cookie from Advise is the only handle used later to disconnect this helper.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);

                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WindowSelectionDelegate = NewEvent;

                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the earliest helper with an equal WindowSelection delegate.
        /// </summary>
        public void remove_WindowSelection(CalroRix._IEFIVue3DEvents_WindowSelectionEventHandler EventDelegate)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    CalroRix._IEFIVue3DEvents_SinkHelper sinkHelper;
                    int eventItem;
                    int eventCount;

                    eventCount = m_aEventSinkHelpers.Count;

                    for (eventItem = 0; eventItem < eventCount; eventItem++)
                    {
                        sinkHelper = (CalroRix._IEFIVue3DEvents_SinkHelper) m_aEventSinkHelpers[eventItem];

                        if (sinkHelper.m_WindowSelectionDelegate != null)
                        {
                            if (sinkHelper.m_WindowSelectionDelegate.Equals(EventDelegate))
                            {
                                m_aEventSinkHelpers.RemoveAt(eventItem);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // When this removal empties the list, the connection point is
                                // released and both fields return to the not-connected state.
                                if (eventCount <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Only stores the container; no connection point is looked up until the first handler is
        /// added. Casting a COM object that lacks IConnectionPointContainer throws
        /// InvalidCastException here. A null argument passes the cast and is stored as a null
        /// target.
        /// </summary>
        public _IEFIVue3DEvents_EventProvider(object ConnectionPointContainer)
        {
            m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)ConnectionPointContainer, false);
        }

        /// <summary>
        /// Calls Cleanup, then GC.SuppressFinalize so the runtime will not run a finalizer for this
        /// object after explicit disposal.
        /// </summary>
        public void Dispose()
        {
            this.Cleanup();
            System.GC.SuppressFinalize(this);
        }
    }
}

#pragma warning restore 1591
