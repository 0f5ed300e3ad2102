// Types of the TelvaBex type library that the generated sources use but do not hold: the coclass
// interfaces (default interface + events, created through their class), the event interfaces with
// the other halves of their providers, and IEFICodageAttribut.

namespace TelvaBex
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid on each of these interfaces is the interface's own IID, not a CLSID. The CoClass
    /// attribute makes "new EFINurbs()" construct EFINurbsClass, and that class's Guid is the CLSID
    /// handed to CoCreateInstance. Each interface declares no members and only joins its
    /// I-interface to the name callers use. An IID here that differs from the type library makes
    /// QueryInterface for it fail, which surfaces as InvalidCastException.
    /// </summary>
    [ComImport, Guid("F8874048-1F1B-4048-8C6A-FC2C18E923F6"), CoClass(typeof(EFINurbsClass))] public interface EFINurbs : IEFINurbs { }
    [ComImport, Guid("717875FF-958C-44A1-977F-3C710D2BA1F8"), CoClass(typeof(EFIArcParaboleClass))] public interface EFIArcParabole : IEFIArcParabole { }
    [ComImport, Guid("1816CEA5-625C-4383-89B7-770081E896BD"), CoClass(typeof(EFIPointClass))] public interface EFIPoint : IEFIPoint { }
    [ComImport, Guid("76A520EA-73C2-4D6A-8A3A-EE486A6439C7"), CoClass(typeof(EFIRectClass))] public interface EFIRect : IEFIRect { }
    [ComImport, Guid("807C55D1-3FCF-43F8-B1DE-88BDD732C04B"), CoClass(typeof(EFIRegionClass))] public interface EFIRegion : IEFIRegion { }
    [ComImport, Guid("A83D16C1-5DF2-40B1-8A75-590303E2AADB"), CoClass(typeof(EFISWBodyMeshClass))] public interface EFISWBodyMesh : IEFISWBodyMesh { }
    /// <summary>
    /// EFISpline3Class carries FHidden, yet "new EFISpline3()" still creates it, because CoClass
    /// needs only a ComImport class with a CLSID.
    /// </summary>
    [ComImport, Guid("B6AA79EB-C180-4142-94FD-A0FE94EA8E57"), CoClass(typeof(EFISpline3Class))] public interface EFISpline3 : IEFISpline3 { }
    [ComImport, Guid("BF77B55F-3B8D-49F2-BC94-C380A208C758"), CoClass(typeof(EFIPLineClass))] public interface EFIPLine : IEFIPLine { }
    [ComImport, Guid("0C7151B8-A546-41B7-B287-807967244AAB"), CoClass(typeof(EFIAttSimulationEMClass))] public interface EFIAttSimulationEM : IEFIAttSimulationEM { }
    [ComImport, Guid("FA07CD44-713A-4C8D-B043-5340A3BAD019"), CoClass(typeof(EFIGL2DAttributClass))] public interface EFIGL2DAttribut : IEFIGL2DAttribut { }
    [ComImport, Guid("91BBFBD4-E8F8-46AB-9666-92F67A4D271C"), CoClass(typeof(EFIGLDisplayListClass))] public interface EFIGLDisplayList : IEFIGLDisplayList { }
    [ComImport, Guid("33E97CF1-10D1-446D-9D37-25634D0A0483"), CoClass(typeof(EFIGLMeshAttributClass))] public interface EFIGLMeshAttribut : IEFIGLMeshAttribut { }
    [ComImport, Guid("08A6919A-4E44-4CC6-AB9A-E2B1003571BB"), CoClass(typeof(EFIGLTransformAttributClass))] public interface EFIGLTransformAttribut : IEFIGLTransformAttribut { }
    [ComImport, Guid("D824AE34-BA9B-4DF0-81E4-AF34D715E90D"), CoClass(typeof(EFIIntersectionPointClass))] public interface EFIIntersectionPoint : IEFIIntersectionPoint { }
    [ComImport, Guid("817CF084-F75C-4455-9784-2F396B617C55"), CoClass(typeof(EFIMedialAxisClass))] public interface EFIMedialAxis : IEFIMedialAxis { }
    [ComImport, Guid("4EA16506-2214-4927-BA89-D73AE659DA6D"), CoClass(typeof(EFIArcHeliceClass))] public interface EFIArcHelice : IEFIArcHelice { }
    /// <summary>
    /// Besides its I-interface, EFIOutilEM inherits _IEFIOutilEMEvents_Event. That interface's
    /// ComEventInterface attribute names the provider class that connects event handlers to the
    /// native object.
    /// </summary>
    [ComImport, Guid("D3F615FA-2314-44CB-9712-7DB3BA9AA86B"), CoClass(typeof(EFIOutilEMClass))] public interface EFIOutilEM : IEFIOutilEM, _IEFIOutilEMEvents_Event { }
    /// <summary>
    /// Same pairing as EFIOutilEM, using the _IEFIBrutEMEvents interfaces and their provider.
    /// </summary>
    [ComImport, Guid("91B56B06-12EF-4EC2-97D9-694FD210E48E"), CoClass(typeof(EFIBrutEMClass))] public interface EFIBrutEM : IEFIBrutEM, _IEFIBrutEMEvents_Event { }
    [ComImport, Guid("B90AE3BB-A804-4CD5-9D83-E01E1F5B1189"), CoClass(typeof(EFIArcEllipseClass))] public interface EFIArcEllipse : IEFIArcEllipse { }
    [ComImport, Guid("335F34C8-E545-483F-B323-D80FE1F1D412"), CoClass(typeof(EFIAttGLSelectionClass))] public interface EFIAttGLSelection : IEFIAttGLSelection { }
    [ComImport, Guid("D085D9B8-78FB-4A61-8A7C-B3837095CCC3"), CoClass(typeof(EFICercleClass))] public interface EFICercle : IEFICercle { }
    /// <summary>
    /// EFIModeleGeomUtilClass lists this interface among the ones it implements, so an instance can
    /// be held either as the class or as EFIModeleGeomUtil.
    /// </summary>
    [ComImport, Guid("75C30B73-DF3F-4D58-8692-7221AD4F7261"), CoClass(typeof(EFIModeleGeomUtilClass))] public interface EFIModeleGeomUtil : IEFIModeleGeomUtil { }
    [ComImport, Guid("64DED062-13FD-43B5-B4BF-B96A055FCE4F"), CoClass(typeof(EFIArreteClass))] public interface EFIArrete : IEFIArrete { }
    [ComImport, Guid("787F7838-7612-457B-9DD5-EC0EB88BB160"), CoClass(typeof(EFIBezier3Class))] public interface EFIBezier3 : IEFIBezier3 { }
    [ComImport, Guid("6FD64307-DCD8-4332-AF3F-D294D7B86731"), CoClass(typeof(EFICoordSysClass))] public interface EFICoordSys : IEFICoordSys { }
    [ComImport, Guid("218D40D2-E4F7-467D-BFC2-14024CFB8E8F"), CoClass(typeof(EFIDroiteClass))] public interface EFIDroite : IEFIDroite { }
    [ComImport, Guid("C55552CD-F857-4A7D-8FEA-FEC98D6CB0CF"), CoClass(typeof(EFIBoxClass))] public interface EFIBox : IEFIBox { }
    [ComImport, Guid("31E0BA3A-7F07-4966-9B1A-227C42A3C28F"), CoClass(typeof(EFIBezierR2Class))] public interface EFIBezierR2 : IEFIBezierR2 { }
    [ComImport, Guid("023DF655-1B19-446A-806B-E12500EA1CCC"), CoClass(typeof(EFIMeshClass))] public interface EFIMesh : IEFIMesh { }
    /// <summary>
    /// Unlike its neighbours, this interface has no ComImport, Guid or CoClass attribute. It is a
    /// plain managed interface, and "new EFICodageAttribut()" does not compile.
    /// </summary>
    public interface EFICodageAttribut : IEFICodageAttribut { }
    [ComImport, Guid("46EF97EF-62C8-4FE7-AEA3-0E30B42C6E66"), CoClass(typeof(EFIAttSWSelAreteClass))] public interface EFIAttSWSelArete : IEFIAttSWSelArete { }
    [ComImport, Guid("8ECD4F49-701A-42E9-8338-CC830F18CAB1"), CoClass(typeof(EFIArcClass))] public interface EFIArc : IEFIArc { }
    [ComImport, Guid("9F92DEB0-6BD2-4466-829D-BDF94ECA91AE"), CoClass(typeof(EFIAttUNIWINClass))] public interface EFIAttUNIWIN : IEFIAttUNIWIN { }
    [ComImport, Guid("DD6D380B-EB60-4404-B9FF-6778B23A48E7"), CoClass(typeof(EFIVecteurClass))] public interface EFIVecteur : IEFIVecteur { }
    [ComImport, Guid("E5FDDD46-6585-4E55-8633-4C8E631064A4"), CoClass(typeof(EFIAreteCercleClass))] public interface EFIAreteCercle : IEFIAreteCercle { }

    // No own members; its IID is not in the sources, so it is not declared as an imported interface.
    public interface IEFICodageAttribut : IEFIAttribut { }

    /// <summary>
    /// With InterfaceIsIDispatch the native source reaches its sinks only through IDispatch.Invoke,
    /// so events are matched by DispId rather than by vtable slot.
    /// </summary>
    [ComImport, Guid("25BF0197-A8AF-4567-9030-7BAFECC587C1"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _IEFIOutilEMEvents { }

    /// <summary>
    /// ComEventInterface ties the source interface to _IEFIOutilEMEvents_EventProvider, which
    /// services the handlers added through this interface. ComVisible(false) keeps it from being
    /// exposed back to COM.
    /// </summary>
    [ComEventInterface(typeof(_IEFIOutilEMEvents), typeof(_IEFIOutilEMEvents_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _IEFIOutilEMEvents_Event { }

    internal sealed partial class _IEFIOutilEMEvents_EventProvider
    {
        // The other half of Dispose: unadvises every sink still connected and releases the
        // connection point.
        private void Cleanup()
        {
            // Locking the provider instance excludes any other code that locks the same instance,
            // so the helper list is not walked while it is being changed under that lock.
            lock (this)
            {
                // A null connection point means teardown already ran or nothing was connected, so
                // a repeated Cleanup returns here and does nothing.
                if (m_ConnectionPoint == null) return;
                // Each helper holds the cookie that identified its sink when it was advised.
                // Unadvise must run before the release below, because it still needs the live
                // connection point.
                foreach (_IEFIOutilEMEvents_SinkHelper helper in m_aEventSinkHelpers) m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // ReleaseComObject accepts only runtime callable wrappers, hence the IsComObject
                // test. It drops this wrapper's native reference now instead of waiting for
                // finalization.
                if (Marshal.IsComObject(m_ConnectionPoint)) Marshal.ReleaseComObject(m_ConnectionPoint);
                // Clearing the field sends any later Cleanup to the early return above.
                m_ConnectionPoint = null;
                // Dropping the list releases the managed references to the disconnected helpers.
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// Same dispinterface shape as _IEFIOutilEMEvents, for the EFIBrutEM source.
    /// </summary>
    [ComImport, Guid("F8D7F5F9-1026-4BD4-8FA8-54DC1F75AA27"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _IEFIBrutEMEvents { }

    /// <summary>
    /// Links the EFIBrutEM events to _IEFIBrutEMEvents_EventProvider, in the same way as the
    /// EFIOutilEM pair.
    /// </summary>
    [ComEventInterface(typeof(_IEFIBrutEMEvents), typeof(_IEFIBrutEMEvents_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _IEFIBrutEMEvents_Event { }

    internal sealed partial class _IEFIBrutEMEvents_EventProvider
    {
        // The other half of Dispose: unadvises every sink still connected and releases the
        // connection point.
        private void Cleanup()
        {
            // Same locking and teardown as the EFIOutilEM provider's Cleanup, and the steps need
            // the same order.
            lock (this)
            {
                if (m_ConnectionPoint == null) return;
                // As above, every sink is unadvised with its cookie while the connection point is
                // still held.
                foreach (_IEFIBrutEMEvents_SinkHelper helper in m_aEventSinkHelpers) m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                if (Marshal.IsComObject(m_ConnectionPoint)) Marshal.ReleaseComObject(m_ConnectionPoint);
                // Setting this to null ends further teardown, so a second call returns at the null
                // check.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
