/*
 * Twenty-two codes numbered 1 to 22 with explicit values, so each member's integer stays fixed
 * whatever order the members are declared in.
 */
namespace TelvaBex
{
    public enum MGEOMAttributType_e
    {
        /// <summary>
        /// No member holds 0, so default(MGEOMAttributType_e) names no member, and Enum.IsDefined
        /// returns false for it.
        /// </summary>
        AttributType_GL2D = 1,
        AttributType_Approximation = 2,
        AttributType_Codage = 3,
        AttributType_5X = 4,
        AttributType_Decoupage = 5,
        AttributType_GLMesh = 6,
        AttributType_SWSelection = 7,
        AttributType_Filetage = 8,
        AttributType_GLSelection = 9,
        AttributType_Attache = 10,
        AttributType_DoNotRemove = 11,
        AttributType_Typage = 12,
        AttributType_SimulationEM = 13,
        AttributType_CF2ACAD = 14,
        AttributType_CFEnroulement = 15,
        AttributType_CFSurfaceReglee = 16,
        AttributType_UNIWIN = 17,
        AttributType_GLTransform = 18,
        AttributType_OffsetArete = 19,
        AttributType_SWSelArete = 20,
        AttributTypeSWSurf3D = 21,
        AttributType_ActiveSpindle = 22,
    }
}
