/*
 * Declares a managed wrapper for a COM mesh component. Constructing EFIMeshClass makes the CLR
 * create the COM object registered under the class GUID, and every method is an extern with no
 * managed body that the runtime forwards to that object. Arguments cross the boundary according to
 * the MarshalAs attribute on each parameter: strings go as BSTR, peer objects such as EFIPLine or
 * another EFIMesh go as typed interface pointers, and untyped objects go either as IDispatch or as
 * VARIANT. The mesh data itself lives in the native object, so loads, transforms and combinations
 * made through one call are what later calls on the same instance work on.
 */
namespace TelvaBex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The GUID is the CLSID used for activation. ClassInterfaceType.None means no class interface
    /// is generated, so callers reach these methods through IEFIMesh or EFIMesh. Each DispId must
    /// match the dispatch identifier the component publishes, and they are written in mixed bases:
    /// 0x13 is 19 and is followed by 20, and 0x1d is 29 and is followed by 30.
    /// </summary>
    [ComImport, Guid("E7E0F5B4-036D-428F-A2E8-19F350544240"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class EFIMeshClass : IEFIMesh, EFIMesh
    {
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern void LoadSTLB([MarshalAs(UnmanagedType.BStr), In] string filename);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern void SaveSTLB([MarshalAs(UnmanagedType.BStr), In] string filename);
        /// <summary>
        /// pBody and pFace are typed as object and sent as IDispatch, so the compiler accepts any
        /// automation object for them. The four error doubles are passed by value, and withMaterial
        /// is passed as a COM VARIANT_BOOL.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void LoadSWBody([MarshalAs(UnmanagedType.IDispatch), In] object pBody, [In, MarshalAs(UnmanagedType.IDispatch)] object pFace, [In] double CurveDistError, [In] double CurveAngError, [In] double FaceDistError, [In] double FaceAngError, [In] bool withMaterial);
        /// <summary>
        /// Profil is marshaled as a typed interface pointer rather than IDispatch, so it must be an
        /// object the component can use as EFIPLine. AngleDebut, AngleFin and sens are forwarded
        /// unchanged, because nothing on the managed side checks their ranges.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void CreateRevolved([In, MarshalAs(UnmanagedType.Interface)] EFIPLine Profil, [In] double Erreur, [In] double AngleDebut, [In] double AngleFin, [In] bool Fill, [In] int sens);
        /// <summary>
        /// XForm is boxed and sent as a VARIANT. This signature does not describe its layout, so
        /// the caller has to match whatever the native method reads. getXForm, Transform,
        /// MultMatrix and getBox pass their matrix arguments in the same VARIANT way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern void setXForm([In, MarshalAs(UnmanagedType.Struct)] object XForm);
        /// <summary>
        /// ColProfil goes as IDispatch, while Hauteur, Erreur and sens are plain values passed
        /// straight through.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern void CreateExtruded([In, MarshalAs(UnmanagedType.IDispatch)] object ColProfil, [In] double Hauteur, [In] double Erreur, [In] int sens);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object getXForm();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void MultMatrix([MarshalAs(UnmanagedType.Struct), In] object M);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern void Interference([MarshalAs(UnmanagedType.Interface), In] EFIMesh Mesh2, [In] int Stop);
        /// <summary>
        /// Stop is a plain int, and Mesh2 must be an EFIMesh interface pointer. Another
        /// EFIMeshClass instance satisfies this.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIMesh Copie();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern void SaveTime([In, MarshalAs(UnmanagedType.BStr)] string fichier);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIMesh Offset([In] double Offset, [In] double Erreur);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern void ZoneRevolution([MarshalAs(UnmanagedType.IDispatch), In] object col);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern void Transform([In, MarshalAs(UnmanagedType.Struct)] object XForm);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern void LoadSWBodyFaces([In, MarshalAs(UnmanagedType.IDispatch)] object pBody, [In, MarshalAs(UnmanagedType.Struct)] object VFaces, [MarshalAs(UnmanagedType.Struct), In] object NomFaces, [In] double CurveDistError, [In] double CurveAngError, [In] double FaceDistError, [In] double FaceAngError, [In] bool AvecVoisins, [In] bool AvecMatiere);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x10)]
        public virtual extern void FillPLine2D([MarshalAs(UnmanagedType.Interface), In] EFIPLine Pline2D);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x11)]
        public virtual extern void ZoneProjection([In, MarshalAs(UnmanagedType.IDispatch)] object col);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x12)]
        public virtual extern bool VolumeDeplaceOutil([In, MarshalAs(UnmanagedType.Interface)] EFIPLine ProfilOutil, [In, MarshalAs(UnmanagedType.Interface)] EFIPoint PD, [In, MarshalAs(UnmanagedType.Interface)] EFIVecteur AxeD, [MarshalAs(UnmanagedType.Interface), In] EFIPoint PF, [MarshalAs(UnmanagedType.Interface), In] EFIVecteur AxeF, [In] double Erreur);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x13)]
        public virtual extern void Translate([MarshalAs(UnmanagedType.Struct), In] object T);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(20)]
        public virtual extern void ToAutocad([MarshalAs(UnmanagedType.BStr), In] string filename, [In] int color);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x15)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIMesh Offset2([In] double Offset);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x16)]
        public virtual extern void CoupePlan([In, MarshalAs(UnmanagedType.Struct)] ref object Plan, [In, MarshalAs(UnmanagedType.IDispatch)] object ColPLine);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x19)]
        public virtual extern void Retourne();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x1a)]
        public virtual extern void AddMeshForDrawing([In, MarshalAs(UnmanagedType.Interface)] EFIMesh Mesh);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x1b)]
        public virtual extern bool VolumeDeplaceOutilTournage([In, MarshalAs(UnmanagedType.Interface)] EFIPLine ProfilOutil, [MarshalAs(UnmanagedType.Interface), In] EFIArrete AreteDeplacement, [In] double Erreur);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x1d)]
        public virtual extern bool InitFromAutocad([In, MarshalAs(UnmanagedType.Struct)] object MeshData);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(30)]
        public virtual extern void InitModeSelection([In] int TSFace, [In] int TSEdge, [In] int TSVertex);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x1f)]
        public virtual extern void ChangeSelection([In] int IDFaceSelected, [In] int IDEdgeSelected, [In] int IDVertexSelected);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x20)]
        public virtual extern void ChangeOnSelection([In] int IDFaceS, [In] int IDEdgeS, [In] int IDVertexS);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x21)]
        public virtual extern void TestMesh([In] int TEST, [MarshalAs(UnmanagedType.Struct), In] ref object VData);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x22)]
        public virtual extern bool VolumeDeplaceOutil2([In, MarshalAs(UnmanagedType.Interface)] EFIPLine ProfilOutil, [MarshalAs(UnmanagedType.Interface), In] EFIArrete AreteDeplacement, [MarshalAs(UnmanagedType.Interface), In] EFIVecteur AxeD, [MarshalAs(UnmanagedType.Interface), In] EFIVecteur AxeF, [In] double Erreur);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x23)]
        public virtual extern void setTube([In] double Rmin, [In] double RMax, [In] double zmin, [In] double zmax);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x25)]
        public virtual extern bool CreateBox([In, MarshalAs(UnmanagedType.Interface)] EFIBox box);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x26)]
        public virtual extern bool InitFromAcDbPolygonMesh([In, MarshalAs(UnmanagedType.Struct)] object PMeshData, [MarshalAs(UnmanagedType.Struct)] ref object VData);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x27)]
        public virtual extern void Save([MarshalAs(UnmanagedType.BStr), In] string filename);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(40)]
        public virtual extern void Load([MarshalAs(UnmanagedType.BStr), In] string filename);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x29)]
        public virtual extern void BooleanDebug([In, MarshalAs(UnmanagedType.Interface)] EFIMesh pMesh2, [In] int Operation, [In, MarshalAs(UnmanagedType.IDispatch)] object pDispDebugControl);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x2a)]
        public virtual extern void BooleanDebugCommunication([In] int Action, [MarshalAs(UnmanagedType.Struct)] ref object VData);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x2b)]
        public virtual extern void FastAddMesh([MarshalAs(UnmanagedType.Interface), In] EFIMesh MeshtoAdd);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x2c)]
        public virtual extern void LoadSWComponent([In, MarshalAs(UnmanagedType.IDispatch)] object pComponent2, [In] double CurveDistError, [In] double CurveAngError, [In] double FaceDistError, [In] double FaceAngError, [In] bool withMaterial, [MarshalAs(UnmanagedType.Struct), In] object XForm);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x2d)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIMesh OffsetDebug([In] double Offset, [In] double Erreur, [In, MarshalAs(UnmanagedType.IDispatch)] object pDispDebugControl);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x2e)]
        public virtual extern void OffsetDebugCommunication([In] int Action, [MarshalAs(UnmanagedType.Struct)] ref object VData);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x2f)]
        public virtual extern void LoadSWBodyForOffset([In, MarshalAs(UnmanagedType.IDispatch)] object pBody, [In] double Erreur, [In] double AngleErreur, [In] bool UseHighQuality);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x30)]
        public virtual extern void SetTexture([MarshalAs(UnmanagedType.BStr), In] string TexturePath);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x31)]
        public virtual extern void RemoveTexture();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(50)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EFIBox getBox([In, MarshalAs(UnmanagedType.Struct)] object XForm);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x36)]
        public virtual extern void LoadSWBodyForOffset2([In, MarshalAs(UnmanagedType.IDispatch)] object pPartDoc, [In, MarshalAs(UnmanagedType.IDispatch)] object pBody, [In] double Erreur, [In] double AngleErreur, [In] bool UseHighQuality);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x37)]
        public virtual extern bool InitFromAcDbPolyFaceMesh([In, MarshalAs(UnmanagedType.Struct)] object PMeshData, [MarshalAs(UnmanagedType.Struct), In] ref object VOptions);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x3a)]
        public virtual extern void ITransform(ref double XForm);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x3b)]
        public virtual extern bool DetectCollision([MarshalAs(UnmanagedType.Interface), In] EFIMesh pMesh2, [MarshalAs(UnmanagedType.Struct), In] object XForm1, [MarshalAs(UnmanagedType.Struct), In] object XForm2, [MarshalAs(UnmanagedType.Interface)] out EFIBox IntersectionBox);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(60)]
        public virtual extern void Scale([In] double S);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x3d)]
        public virtual extern void Mirror([MarshalAs(UnmanagedType.Struct), In] object plane);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x3e)]
        public virtual extern bool WritetoVARIANT([MarshalAs(UnmanagedType.Struct), In] ref object Var);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x3f)]
        public virtual extern bool ReadfromVARIANT([MarshalAs(UnmanagedType.Struct), In] ref object Var);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x40)]
        public virtual extern void Dispose();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x41)]
        public virtual extern void RemoveAllMaterial();
    }
}
