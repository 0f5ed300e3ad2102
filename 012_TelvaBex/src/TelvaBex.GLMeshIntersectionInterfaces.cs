/*
 * Declares managed views of COM interfaces so .NET code can drive a native mesh and graphics
 * server through runtime callable wrappers. The interfaces cover medial axis computation, display
 * lists, drawing attributes, intersection objects and a mesh type with load, save, build,
 * transform, boolean, offset and collision calls. Each interface is marked ComImport with a fixed
 * Guid, so the runtime implements nothing itself and forwards every call to the COM object behind
 * the wrapper. DispId values are the identifiers used by late-bound IDispatch calls, while
 * declaration order sets the vtable slots used by early-bound calls, so members must not be
 * reordered, inserted or removed.
 */
using System;
using System.Runtime.InteropServices;

#pragma warning disable 1591

namespace TelvaBex
{
    /// <summary>
    /// IEFIMedialAxis Interface
    /// </summary>
    [TypeLibType(4288)]
    [ComImport]
    [Guid("817CF084-F75C-4455-9784-2F396B617C55")]
    public interface IEFIMedialAxis
    {
        [DispId(1)]
        void ComputeVoronoi(double density);
        /// <summary>
        /// The argument is marshaled as an IDispatch pointer, so it must be a COM object or a
        /// managed object the runtime can expose through IDispatch.
        /// </summary>
        [DispId(2)]
        void Initialize([MarshalAs(UnmanagedType.IDispatch), In] object pObject);
        [DispId(3)]
        void ComputeMedialAxis(double Tolerance, double MaxCornerAngle);
        /// <summary>
        /// The result arrives as a VARIANT unpacked into object, so callers must inspect or cast
        /// its runtime type; this declaration fixes no element type.
        /// </summary>
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetMedialAxisPLines();
    }

    /// <summary>
    /// IEFIGLDisplayList Interface
    /// </summary>
    [TypeLibType(4288)]
    [ComImport]
    [Guid("91BBFBD4-E8F8-46AB-9666-92F67A4D271C")]
    public interface IEFIGLDisplayList
    {
        /// <summary>
        /// Add and Remove return a bool marshaled from VARIANT_BOOL, the default for Boolean in COM
        /// interop. DispIds here start at 2; they need not be contiguous but must match the
        /// identifiers the server publishes.
        /// </summary>
        [DispId(2)]
        bool Add([In, MarshalAs(UnmanagedType.IDispatch)] object pObject);
        [DispId(3)]
        bool Remove([In, MarshalAs(UnmanagedType.IDispatch)] object pObject);
        [DispId(4)]
        void Clear();
    }

    /// <summary>
    /// IEFIGL2DAttribut Interface
    /// </summary>
    [TypeLibType(4160)]
    [ComImport]
    [Guid("FA07CD44-713A-4C8D-B043-5340A3BAD019")]
    public interface IEFIGL2DAttribut
    {
        [DispId(1)]
        void setColor(double R, double g, double b, double alpha);
        [DispId(3)]
        void setStipple(int factor, int pattern);
        [DispId(4)]
        void Enable();
        [DispId(5)]
        void Disable();
        /// <summary>
        /// Egale takes the other attribute as a vtable interface pointer and returns a raw short
        /// rather than a bool, so callers compare the number themselves.
        /// </summary>
        [DispId(7)]
        short Egale([MarshalAs(UnmanagedType.Interface), In] EFIGL2DAttribut Att);
        /// <summary>
        /// Values come back through ref parameters: C# requires the variables to be assigned before
        /// the call, and the callee overwrites them in place.
        /// </summary>
        [DispId(9)]
        void getColor(ref double R, ref double g, ref double b, ref double alpha);
        [DispId(11)]
        void getStipple(ref int factor, ref int pattern);
        [DispId(13)]
        void setColor255(int R, int g, int b, int A);
    }

    /// <summary>
    /// IEFIGLMeshAttribut Interface
    /// </summary>
    [TypeLibType(4160)]
    [ComImport]
    [Guid("33E97CF1-10D1-446D-9D37-25634D0A0483")]
    public interface IEFIGLMeshAttribut
    {
        [DispId(1)]
        void Enable();
        [DispId(2)]
        void Disable();
        /// <summary>
        /// Material data is exchanged as a VARIANT in both directions, so its shape is set by the
        /// server, not by this declaration.
        /// </summary>
        [DispId(3)]
        void InitMaterial([MarshalAs(UnmanagedType.Struct), In] object VMat);
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetMaterial();
    }

    [TypeLibType(4160)]
    [ComImport]
    [Guid("08A6919A-4E44-4CC6-AB9A-E2B1003571BB")]
    public interface IEFIGLTransformAttribut
    {
        [DispId(1)]
        void Enable();
        [DispId(2)]
        void Disable();
        /// <summary>
        /// The transform travels as a VARIANT; any value the runtime can convert to a VARIANT
        /// compiles here, and the server decides what it accepts.
        /// </summary>
        [DispId(3)]
        void setXForm([MarshalAs(UnmanagedType.Struct), In] object XF);
    }

    [TypeLibType(4160)]
    [ComImport]
    [Guid("4871B3B7-522F-47F7-A3AE-9E29FDE9C58D")]
    public interface IEFIIntersection
    {
        /// <summary>
        /// Type is read-only because only a getter is declared. The DispId is repeated on the
        /// accessor so that late-bound property reads use the same identifier.
        /// </summary>
        [DispId(1)]
        int Type
        {
            [DispId(1)]
            get;
        }
    }

    [TypeLibType(4160)]
    [ComImport]
    [Guid("D824AE34-BA9B-4DF0-81E4-AF34D715E90D")]
    public interface IEFIIntersectionPoint
    {
        [DispId(4)]
        void setPoint(double X, double Y, double Z);
    }

    [TypeLibType(4160)]
    [ComImport]
    [Guid("023DF655-1B19-446A-806B-E12500EA1CCC")]
    public interface IEFIMesh
    {
        /// <summary>
        /// File names are marshaled as BSTRs, and a null string is passed as a null BSTR.
        /// </summary>
        [DispId(1)]
        void LoadSTLB([MarshalAs(UnmanagedType.BStr), In] string filename);

        [DispId(2)]
        void SaveSTLB([MarshalAs(UnmanagedType.BStr), In] string filename);

        [DispId(3)]
        void LoadSWBody([MarshalAs(UnmanagedType.IDispatch), In] object pBody, [MarshalAs(UnmanagedType.IDispatch), In] object pFace, double CurveDistError, double CurveAngError, double FaceDistError, double FaceAngError, bool withMaterial);
        /// <summary>
        /// The profile is passed as a vtable interface pointer of the EFIPLine type, not through
        /// IDispatch, so the object must implement that interface.
        /// </summary>
        [DispId(4)]
        void CreateRevolved([MarshalAs(UnmanagedType.Interface), In] EFIPLine Profil, double Erreur, double AngleDebut, double AngleFin, bool Fill, int sens);
        [DispId(5)]
        void setXForm([MarshalAs(UnmanagedType.Struct), In] object XForm);
        [DispId(6)]
        void CreateExtruded([MarshalAs(UnmanagedType.IDispatch), In] object ColProfil, double Hauteur, double Erreur, int sens);
        [DispId(7)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object getXForm();
        [DispId(8)]
        void MultMatrix([MarshalAs(UnmanagedType.Struct), In] object M);
        [DispId(9)]
        void Interference([MarshalAs(UnmanagedType.Interface), In] EFIMesh Mesh2, int Stop);
        /// <summary>
        /// The returned interface pointer is wrapped by the runtime on return; if the server
        /// returns a null pointer, the caller receives null.
        /// </summary>
        [DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIMesh Copie();
        [DispId(11)]
        void SaveTime([MarshalAs(UnmanagedType.BStr), In] string fichier);
        [DispId(12)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIMesh Offset(double Offset, double Erreur);
        [DispId(13)]
        void ZoneRevolution([MarshalAs(UnmanagedType.IDispatch), In] object col);
        [DispId(14)]
        void Transform([MarshalAs(UnmanagedType.Struct), In] object XForm);

        /// <summary>
        /// Construction du mesh a partir de faces d'un corps solidworks.
        /// </summary>
        /// <param name="pBody">ISldWorks Body</param>
        /// <param name="VFaces">Tableau contenant les indices des faces a conserver dans l'objet mesh</param>
        /// <param name="NomFaces">Tableau contenant les noms des faces.</param>
        /// <param name="AvecMatiere">Conservation ou non des proprietes de materiau du corps</param>
        [DispId(15)]
        void LoadSWBodyFaces([MarshalAs(UnmanagedType.IDispatch), In] object pBody, [MarshalAs(UnmanagedType.Struct), In] object VFaces, [MarshalAs(UnmanagedType.Struct), In] object NomFaces, double CurveDistError, double CurveAngError, double FaceDistError, double FaceAngError, bool AvecVoisins, bool AvecMatiere);
        [DispId(16)]
        void FillPLine2D([MarshalAs(UnmanagedType.Interface), In] EFIPLine Pline2D);
        [DispId(17)]
        void ZoneProjection([MarshalAs(UnmanagedType.IDispatch), In] object col);
        [DispId(18)]
        bool VolumeDeplaceOutil([MarshalAs(UnmanagedType.Interface), In] EFIPLine ProfilOutil, [MarshalAs(UnmanagedType.Interface), In] EFIPoint PD, [MarshalAs(UnmanagedType.Interface), In] EFIVecteur AxeD, [MarshalAs(UnmanagedType.Interface), In] EFIPoint PF, [MarshalAs(UnmanagedType.Interface), In] EFIVecteur AxeF, double Erreur);
        [DispId(19)]
        void Translate([MarshalAs(UnmanagedType.Struct), In] object T);
        [DispId(20)]
        void ToAutocad([MarshalAs(UnmanagedType.BStr), In] string filename, int color);
        [DispId(21)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIMesh Offset2(double Offset);
        /// <summary>
        /// Plan is a VARIANT passed by reference in both directions, so the callee may replace the
        /// caller's value. ColPLine goes across as an IDispatch pointer.
        /// </summary>
        [DispId(22)]
        void CoupePlan([MarshalAs(UnmanagedType.Struct), In, Out] ref object Plan, [MarshalAs(UnmanagedType.IDispatch), In] object ColPLine);
        [DispId(25)]
        void Retourne();
        [DispId(26)]
        void AddMeshForDrawing([MarshalAs(UnmanagedType.Interface), In] EFIMesh Mesh);
        [DispId(27)]
        bool VolumeDeplaceOutilTournage([MarshalAs(UnmanagedType.Interface), In] EFIPLine ProfilOutil, [MarshalAs(UnmanagedType.Interface), In] EFIArrete AreteDeplacement, double Erreur);
        /// <summary>
        /// The blank line does not detach the attribute: DispId(29) still applies to
        /// InitFromAutocad below. The same holds for the attributes on 30, 31 and 44.
        /// </summary>
        [DispId(29)]

        bool InitFromAutocad([MarshalAs(UnmanagedType.Struct), In] object MeshData);
        [DispId(30)]

        void InitModeSelection(int TSFace, int TSEdge, int TSVertex);
        [DispId(31)]

        void ChangeSelection(int IDFaceSelected, int IDEdgeSelected, int IDVertexSelected);
        [DispId(32)]
        void ChangeOnSelection(int IDFaceS, int IDEdgeS, int IDVertexS);
        /// <summary>
        /// TEST is a plain integer selector, and VData is an in/out VARIANT that the server can
        /// read and replace before returning.
        /// </summary>
        [DispId(33)]
        void TestMesh(int TEST, [MarshalAs(UnmanagedType.Struct), In, Out] ref object VData);
        [DispId(34)]
        bool VolumeDeplaceOutil2([MarshalAs(UnmanagedType.Interface), In] EFIPLine ProfilOutil, [MarshalAs(UnmanagedType.Interface), In] EFIArrete AreteDeplacement, [MarshalAs(UnmanagedType.Interface), In] EFIVecteur AxeD, [MarshalAs(UnmanagedType.Interface), In] EFIVecteur AxeF, double Erreur);
        [DispId(35)]
        void setTube(double Rmin, double RMax, double zmin, double zmax);
        [DispId(37)]
        bool CreateBox([MarshalAs(UnmanagedType.Interface), In] EFIBox box);
        /// <summary>
        /// PMeshData is input only, while VData is passed by reference so the server can hand data
        /// back in it alongside the bool result.
        /// </summary>
        [DispId(38)]
        bool InitFromAcDbPolygonMesh([MarshalAs(UnmanagedType.Struct), In] object PMeshData, [MarshalAs(UnmanagedType.Struct), In, Out] ref object VData);
        [DispId(39)]
        void Save([MarshalAs(UnmanagedType.BStr), In] string filename);
        [DispId(40)]
        void Load([MarshalAs(UnmanagedType.BStr), In] string filename);
        [DispId(41)]
        void BooleanDebug([MarshalAs(UnmanagedType.Interface), In] EFIMesh pMesh2, int Operation, [MarshalAs(UnmanagedType.IDispatch), In] object pDispDebugControl);
        /// <summary>
        /// Action and the by-reference VARIANT form a two-way exchange. The caller supplies a value
        /// and reads back whatever the server leaves in VData.
        /// </summary>
        [DispId(42)]
        void BooleanDebugCommunication(int Action, [MarshalAs(UnmanagedType.Struct), In, Out] ref object VData);
        [DispId(43)]
        void FastAddMesh([MarshalAs(UnmanagedType.Interface), In] EFIMesh MeshtoAdd);
        [DispId(44)]

        void LoadSWComponent([MarshalAs(UnmanagedType.IDispatch), In] object pComponent2, double CurveDistError, double CurveAngError, double FaceDistError, double FaceAngError, bool withMaterial, [MarshalAs(UnmanagedType.Struct), In] object XForm);
        [DispId(45)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIMesh OffsetDebug(
            double Offset, double Erreur, [MarshalAs(UnmanagedType.IDispatch), In] object pDispDebugControl);

        [DispId(46)]
        void OffsetDebugCommunication(int Action, [MarshalAs(UnmanagedType.Struct), In, Out] ref object VData);
        [DispId(47)]
        void LoadSWBodyForOffset([MarshalAs(UnmanagedType.IDispatch), In] object pBody, double Erreur, double AngleErreur, bool UseHighQuality);
        [DispId(48)]
        void SetTexture([MarshalAs(UnmanagedType.BStr), In] string TexturePath);
        [DispId(49)]
        void RemoveTexture();
        [DispId(50)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EFIBox getBox([MarshalAs(UnmanagedType.Struct), In] object XForm);

        [DispId(54)]
        void LoadSWBodyForOffset2([MarshalAs(UnmanagedType.IDispatch), In] object pPartDoc, [MarshalAs(UnmanagedType.IDispatch), In] object pBody, double Erreur, double AngleErreur, bool UseHighQuality);

        [DispId(55)]
        bool InitFromAcDbPolyFaceMesh([MarshalAs(UnmanagedType.Struct), In] object PMeshData, [MarshalAs(UnmanagedType.Struct), In, Out] ref object VOptions);
        /// <summary>
        /// Unlike Transform, this takes a single double by reference, marshaled as a pointer the
        /// callee can read and overwrite, with no VARIANT wrapping.
        /// </summary>
        [DispId(58)]
        void ITransform([In, Out] ref double XForm);

        /// <summary>
        /// The bool result is marshaled from VARIANT_BOOL, and IntersectionBox is set through an
        /// out interface pointer. C# treats it as assigned after the call, and a null pointer from
        /// the server arrives as null.
        /// </summary>
        [DispId(59)]
        bool DetectCollision([MarshalAs(UnmanagedType.Interface), In] EFIMesh pMesh2, [MarshalAs(UnmanagedType.Struct), In] object XForm1, [MarshalAs(UnmanagedType.Struct), In] object XForm2, [MarshalAs(UnmanagedType.Interface)] out EFIBox IntersectionBox);

        [DispId(60)]
        void Scale(double S);
        [DispId(61)]
        void Mirror([MarshalAs(UnmanagedType.Struct), In] object plane);
        /// <summary>
        /// Both calls take the VARIANT by reference, so the caller's variable can be replaced by
        /// the server.
        /// </summary>
        [DispId(62)]
        bool WritetoVARIANT([MarshalAs(UnmanagedType.Struct), In, Out] ref object Var);
        [DispId(63)]
        bool ReadfromVARIANT([MarshalAs(UnmanagedType.Struct), In, Out] ref object Var);
        /// <summary>
        /// Dispose here is an ordinary COM method with DispId 64. The interface does not inherit
        /// IDisposable, so a using statement will not call it, and calling it does not release the
        /// runtime callable wrapper.
        /// </summary>
        [DispId(64)]
        void Dispose();
        [DispId(65)]
        void RemoveAllMaterial();
    }
}
