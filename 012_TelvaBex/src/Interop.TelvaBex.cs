/*
 * Declares a managed wrapper for a COM class that lives in an external server and contains no
 * managed logic: every member is an extern stub that the runtime forwards to the server's
 * implementation. A caller creates an instance with new, which asks COM to activate the class
 * identified by the Guid attribute. The caller then passes data in as interface pointers, doubles,
 * ints, BSTR strings, VARIANTs and IDispatch objects. Results come back as return values, through
 * ref and out parameters, or through the caller-supplied objects. Returned interfaces arrive
 * wrapped in runtime callable wrappers. A failing HRESULT from the server is raised as a managed
 * exception instead of being returned.
 */
namespace TelvaBex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System;

    /// <summary>
    /// ComImport with this Guid means that new EFIPLineClass() activates the registered COM class
    /// with that CLSID; if nothing is registered, activation throws a COMException.
    /// ClassInterfaceType.None means no class interface is generated, so callers reach the object
    /// only through IEFIPLine and EFIPLine. FCanCreate marks the class as creatable in the type
    /// library.
    /// </summary>
    [Guid("7B44919E-A5A6-4AEF-BFF6-A9A67E62D488")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class EFIPLineClass : IEFIPLine, EFIPLine
    {
        /// <summary>
        /// Each stub's MethodImpl(InternalCall, Runtime) leaves the body to the runtime, which
        /// routes the call to the COM object; DispId gives the dispatch number used when the member
        /// is called late-bound through IDispatch. The argument is marshaled as an IDispatch
        /// pointer, so any COM object can be passed, and a managed object is handed over through a
        /// COM-callable wrapper exposing IDispatch.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Init([MarshalAs(UnmanagedType.IDispatch)] object Collection);
        /// <summary>
        /// UnmanagedType.Interface passes the EFIArrete interface pointer itself; an RCW from the
        /// same server is unwrapped to its native pointer, while a managed implementation is
        /// exposed through a COM-callable wrapper.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddLast([MarshalAs(UnmanagedType.Interface)] EFIArrete LA);
        /// <summary>
        /// The server's returned interface pointer is wrapped in a runtime callable wrapper; a null
        /// pointer comes back as null, so callers should check before using the result.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine Copie();
        /// <summary>
        /// All three coordinates go by value, and the method returns nothing, so the caller gets no
        /// direct result from it.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void setDefaultNormale(double X, double Y, double Z);
        /// <summary>
        /// Both arguments go as IDispatch pointers, in the order declared; passing null sends a
        /// null pointer to the server.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Intersection([MarshalAs(UnmanagedType.IDispatch)] object objet, [MarshalAs(UnmanagedType.IDispatch)] object Collection);
        /// <summary>
        /// The COM method's retval double becomes this return value; if the server signals failure,
        /// the caller gets an exception instead of a value.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double getAngleSommet([MarshalAs(UnmanagedType.Interface)] EFIPoint P);
        /// <summary>
        /// In COM interop a bool return defaults to VARIANT_BOOL, which the marshaler converts to a
        /// managed bool.
        /// </summary>
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsIn([MarshalAs(UnmanagedType.Interface)] EFIPoint P);
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsOn([MarshalAs(UnmanagedType.Interface)] EFIPoint P);
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsClosed();
        /// <summary>
        /// Returns an interface pointer as an RCW, the same way Copie does.
        /// </summary>
        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIArrete getLast();
        /// <summary>
        /// The int travels as a 32-bit signed value, and the server alone decides how i is
        /// interpreted.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern EFIArrete Item(int i);
        /// <summary>
        /// The object goes as an IDispatch pointer, as in Init.
        /// </summary>
        [DispId(14)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void toDoubleList([MarshalAs(UnmanagedType.IDispatch)] object Collection);
        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void OwnIntersection([MarshalAs(UnmanagedType.IDispatch)] object Collection);
        /// <summary>
        /// out means the caller's current value is not sent; the server fills the interface
        /// pointer, which is wrapped as an RCW, or set to null if the server leaves it empty,
        /// alongside the bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(17)]
        public virtual extern bool IsPlane([MarshalAs(UnmanagedType.Interface)] out EFIVecteur VN);
        /// <summary>
        /// C and A go by value, and a new EFIPLine interface comes back wrapped like Copie's
        /// result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(19)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine InBase(double C, double A);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(20)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern EFIPLine RetourBase(double C, double A);
        /// <summary>
        /// ref passes the address of each double, so the caller's values go in and any values the
        /// server writes are visible in C and A after return.
        /// </summary>
        [DispId(21)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void NormaleCA(ref double C, ref double A);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(23)]
        public virtual extern void TEST(double d, double sens);
        /// <summary>
        /// 0x1a is 26; hexadecimal and decimal DispId literals differ only in notation, and they
        /// follow on from DispId(23).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1a)]
        public virtual extern int getSens();
        [DispId(0x1b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine Retourne();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1c)]
        public virtual extern double getLongueur();
        /// <summary>
        /// UnmanagedType.Struct sends the object as a VARIANT, here by reference: the current value
        /// goes in and whatever the server stores comes back converted, so a SAFEARRAY returned
        /// there would reach the caller as a managed array.
        /// </summary>
        [DispId(0x1d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void toDoubleVARIANT([MarshalAs(UnmanagedType.Struct)] ref object DblV);
        /// <summary>
        /// By-value VARIANT: a managed double[] would be converted to a SAFEARRAY and null to an
        /// empty VARIANT, and nothing is written back to the caller's variable.
        /// </summary>
        [DispId(30)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void InitVar([MarshalAs(UnmanagedType.Struct)] object V);
        /// <summary>
        /// Takes an EFIArrete interface pointer, as AddLast does.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x1f)]
        public virtual extern void ChangeStart([MarshalAs(UnmanagedType.Interface)] EFIArrete Arr);
        [DispId(0x20)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddFirst([MarshalAs(UnmanagedType.Interface)] EFIArrete FA);
        /// <summary>
        /// PAxe is optional, so a C# caller may omit it; the compiler then supplies the boxed int
        /// 0, which travels as an integer VARIANT with value 0.
        /// </summary>
        [DispId(0x21)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Rotate([MarshalAs(UnmanagedType.Interface)] EFIVecteur Axe, double alpha, [In, Optional, DefaultParameterValue(0), MarshalAs(UnmanagedType.Struct)] object PAxe);
        /// <summary>
        /// Takes no arguments and returns nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x22)]
        public virtual extern void RemoveLast();
        [DispId(0x23)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RemoveFirst();
        [DispId(0x24)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine getApproximation();
        [DispId(0x25)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine ToNormalBase([MarshalAs(UnmanagedType.Interface)] EFIVecteur N);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x26)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern EFIPLine FromNormalBase([MarshalAs(UnmanagedType.Interface)] EFIVecteur N);
        /// <summary>
        /// One interface pointer and two IDispatch objects, passed in the order declared.
        /// </summary>
        [DispId(0x27)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Decoupe([MarshalAs(UnmanagedType.Interface)] EFIPLine PL2, [MarshalAs(UnmanagedType.IDispatch)] object COL1, [MarshalAs(UnmanagedType.IDispatch)] object COL2);
        /// <summary>
        /// Both interface pointers go by reference, so the caller's current objects (or null) are
        /// sent in, and any pointers the server stores replace them as new RCWs.
        /// </summary>
        [DispId(40)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void GetEnveloppesOuvert([MarshalAs(UnmanagedType.Interface)] ref EFIPLine PLD, [MarshalAs(UnmanagedType.Interface)] ref EFIPLine PLG);
        [DispId(0x29)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine GetEnveloppeFerme();
        /// <summary>
        /// The managed value is converted to a VARIANT by value, as in InitVar.
        /// </summary>
        [DispId(0x2a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void MultMatrix([MarshalAs(UnmanagedType.Struct)] object M);
        [DispId(0x2b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Translate([MarshalAs(UnmanagedType.Struct)] object T);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2c)]
        public virtual extern void FacteurEchelle(double S);
        /// <summary>
        /// The string is converted to a BSTR for the duration of the call; a null string becomes a
        /// null BSTR.
        /// </summary>
        [DispId(0x2d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ToAutocad([MarshalAs(UnmanagedType.BStr)] string fichier);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2e)]
        public virtual extern int Position([MarshalAs(UnmanagedType.Interface)] EFIPLine PL2);
        /// <summary>
        /// The member shares its name with System.Boolean but is called as an instance method;
        /// Operation is passed as a raw int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2f)]
        public virtual extern void Boolean([MarshalAs(UnmanagedType.Interface)] EFIPLine PL2, int Operation, [MarshalAs(UnmanagedType.IDispatch)] object ColExt, [MarshalAs(UnmanagedType.IDispatch)] object ColInt);
        [DispId(0x30), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Common([MarshalAs(UnmanagedType.Interface)] EFIPLine PL2, [MarshalAs(UnmanagedType.IDispatch)] object col);
        [DispId(0x31), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsValid();
        /// <summary>
        /// COM binds the parameters by position, so the four doubles must keep this xmin, xmax,
        /// ymin, ymax order; C# named arguments are reordered by the compiler before the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(50)]
        public virtual extern void Balayage3D(double xmin, double xmax, double ymin, double ymax, [MarshalAs(UnmanagedType.IDispatch)] object Collection);
        /// <summary>
        /// The bool argument is marshaled as VARIANT_BOOL by default, and col goes as an IDispatch
        /// pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x33)]
        public virtual extern void In([MarshalAs(UnmanagedType.Interface)] EFIPLine PL2, bool Strict, [MarshalAs(UnmanagedType.IDispatch)] object col);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x34)]
        public virtual extern void ToAutocad3D([MarshalAs(UnmanagedType.BStr)] string fichier, int couleur);
        /// <summary>
        /// P goes by value, while T, Arrete and Tangente go by reference: their starting values are
        /// sent, and whatever the server writes into them, including replacement interface
        /// pointers, is visible after return along with the returned point.
        /// </summary>
        [DispId(0x35)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPoint PlusProche2D([MarshalAs(UnmanagedType.Interface)] EFIPoint P, ref double T, [MarshalAs(UnmanagedType.Interface)] ref EFIArrete Arrete, [MarshalAs(UnmanagedType.Interface)] ref EFIVecteur Tangente);
        [DispId(0x36), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Debug();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x37)]
        public virtual extern void ArrangeProfil(double EPSAngle);
        /// <summary>
        /// The result is a VARIANT converted to whatever managed type its variant type maps to, so
        /// callers must inspect the object's runtime type before using it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x38)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object SimulationCut(double Pas, double PasAngulaire, double ErreurEM);
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x39)]
        public virtual extern EFIPLine SegmenteTrajectoire(double Erreur, double lmin);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x3a)]
        public virtual extern void Transform([MarshalAs(UnmanagedType.Struct)] object XForm);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x3b)]
        public virtual extern bool IsConvexe();
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(60)]
        public virtual extern EFIPoint PlusLoinDirection([MarshalAs(UnmanagedType.Interface)] EFIVecteur Direction);
        /// <summary>
        /// With out parameters a C# caller need not initialise L1 and L2; IsOblong below uses ref
        /// instead, so its caller must assign both before calling.
        /// </summary>
        [DispId(0x3d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsRectangle(out double L1, out double L2);
        [DispId(0x3e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine SegmenteTout(double Pas);
        [DispId(0x3f)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine CompacteGravure(double Erreur, bool withHelice);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine SegmenteTournage(double Erreur);
        /// <summary>
        /// ref doubles: the caller's values are sent in and any updates from the server are visible
        /// afterwards.
        /// </summary>
        [DispId(0x41)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsOblong(ref double L1, ref double L2);
        /// <summary>
        /// Two doubles and an int by value, returning a new EFIPLine wrapper.
        /// </summary>
        [DispId(0x42), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine TransformationTournage(double AnglePlonge, double AngleRemonte, int cotematiere);
        /// <summary>
        /// Each bool becomes a VARIANT_BOOL by default.
        /// </summary>
        [DispId(0x43)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine EliminesGorges(bool EliminesRadiales, bool EliminesFrontales, bool Exterieur, int cotematiere);
        [DispId(0x44)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine GorgesRadialesInferieure(bool Exterieur, [MarshalAs(UnmanagedType.IDispatch)] object Collection);
        /// <summary>
        /// Three caller-supplied IDispatch objects are passed in the order declared.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x45)]
        public virtual extern void GetGorges(bool Exterieur, int cotematiere, [MarshalAs(UnmanagedType.IDispatch)] object ColRadiales, [MarshalAs(UnmanagedType.IDispatch)] object ColFrontales, [MarshalAs(UnmanagedType.IDispatch)] object ColBoth);
        /// <summary>
        /// Both arguments are interface pointers; passing null sends a null pointer.
        /// </summary>
        [DispId(70)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsSame([MarshalAs(UnmanagedType.Interface)] EFIPLine pline, [MarshalAs(UnmanagedType.Interface)] EFIVecteur VTransToPline);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x47)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine TraceProfil([MarshalAs(UnmanagedType.Interface)] EFIPoint PDepart, [MarshalAs(UnmanagedType.Interface)] EFIPoint PFin);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x48), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern EFIPLine SupprimeAretesInutiles(double EPSAngle);
        /// <summary>
        /// Same parameter shape as In at DispId 0x33.
        /// </summary>
        [DispId(0x49)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Out([MarshalAs(UnmanagedType.Interface)] EFIPLine PL2, bool Strict, [MarshalAs(UnmanagedType.IDispatch)] object col);
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4a)]
        public virtual extern EFIPLine GorgesFrontalesInferieure(bool Avant, [MarshalAs(UnmanagedType.IDispatch)] object Collection);
        [DispId(0x4b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsLine();
        /// <summary>
        /// The object is sent as a VARIANT, as in InitVar.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4c)]
        public virtual extern void InsereAnglesSurArcs([MarshalAs(UnmanagedType.Struct)] object TbAngles);
        [DispId(0x4d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void InitSplineDXF([MarshalAs(UnmanagedType.Struct)] object V);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x4e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern EFIPLine TraceProfilSimul([MarshalAs(UnmanagedType.Interface)] EFIPoint PDepart, [MarshalAs(UnmanagedType.Interface)] EFIPoint PFin);
        /// <summary>
        /// Returns an interface rather than the VARIANT that SimulationCut returns, even though the
        /// two take the same three doubles.
        /// </summary>
        [DispId(0x4f)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine SimulationCutEM(double Pas, double PasAngulaire, double ErreurEM);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(80), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern EFIPLine SimulationCutErreurEM(double ErreurEM);
        /// <summary>
        /// 0x51 is 81; the double comes back from the server's retval.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x51)]
        public virtual extern double getSurface();
        [DispId(0x52)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double Parametre([MarshalAs(UnmanagedType.Interface)] EFIPoint P);
        [DispId(0x54), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine InterpolationCut(double Erreur, double lmin);
        [DispId(0x55), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void InverseNormale();
        /// <summary>
        /// The bool named Out is an ordinary input value, not an out parameter.
        /// </summary>
        [DispId(0x56)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void NoFitPolygone([MarshalAs(UnmanagedType.Interface)] EFIPLine Orbiting, bool Out, [MarshalAs(UnmanagedType.IDispatch)] object ColRetour);
        /// <summary>
        /// Both trailing parameters are optional and default to the boxed int 0; because they are
        /// by-value VARIANTs, the server cannot replace the caller's variables through them.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x57)]
        public virtual extern EFIPoint Eval(double T, [In, Optional, DefaultParameterValue(0), MarshalAs(UnmanagedType.Struct)] object Tangente, [In, Optional, DefaultParameterValue(0), MarshalAs(UnmanagedType.Struct)] object DeriveSeconde);
        /// <summary>
        /// Same optional-VARIANT layout as Eval, with leval in place of T.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x58)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPoint EvalCurviligne(double leval, [In, Optional, DefaultParameterValue(0), MarshalAs(UnmanagedType.Struct)] object Tangente, [In, Optional, DefaultParameterValue(0), MarshalAs(UnmanagedType.Struct)] object DeriveSeconde);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x59)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine ProjectOnPlane([MarshalAs(UnmanagedType.Struct)] object Plan);
        /// <summary>
        /// sens goes as a raw int, and col as an IDispatch pointer.
        /// </summary>
        [DispId(0x5b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Offset(double decalage, int sens, [MarshalAs(UnmanagedType.IDispatch)] object col);
        /// <summary>
        /// The filename is converted to a BSTR, as in ToAutocad.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x5c)]
        public virtual extern void Load([MarshalAs(UnmanagedType.BStr)] string filename);
        [DispId(0x5d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Save([MarshalAs(UnmanagedType.BStr)] string filename);
        /// <summary>
        /// [In] on a by-value double changes nothing about how it is marshaled.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x5e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern EFIPLine GetPolygoneConvexe([In] double Tolerance);
        [DispId(0x5f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIPLine SimplifySegmentTrajectoire(double Erreur);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60)]
        public virtual extern void Mirror([MarshalAs(UnmanagedType.Struct)] object plane);
        /// <summary>
        /// Three out doubles are filled by the server alongside the bool result.
        /// </summary>
        [DispId(0x61), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsRoundedRectangle(out double L1, out double L2, out double R);
        /// <summary>
        /// Unlike Transform, which takes XForm as a VARIANT, this member passes the address of one
        /// double variable; anything the server writes through it is visible in that variable after
        /// return.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x62)]
        public virtual extern void ITransform(ref double XForm);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x63)]
        public virtual extern void TransformInverse([MarshalAs(UnmanagedType.Struct)] object XForm);
        /// <summary>
        /// DispId(100) sits between 0x63 (99) and 0x65 (101), and the member mirrors ITransform for
        /// TransformInverse.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(100)]
        public virtual extern void ITransformInverse(ref double XForm);
        /// <summary>
        /// A separate dispatch entry from IsConvexe that takes a by-value tolerance.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x65)]
        public virtual extern bool IsConvexe2([In] double ToleranceAngle);
    }
}
