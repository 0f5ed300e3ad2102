/*
 * Eleven codes numbered 0 to 10 in sequence; default(MGEOMAreteType_e) is AreteType_Ligne, since
 * it holds 0.
 */
namespace TelvaBex
{
    public enum MGEOMAreteType_e
    {
        AreteType_Ligne = 0,
        AreteType_Arc = 1,
        AreteType_Cercle = 2,
        AreteType_Spline3 = 3,
        AreteType_Bezier3 = 4,
        AreteType_BezierR2 = 5,
        AreteType_ArcEllipse = 6,
        AreteType_ArcParabole = 7,
        AreteType_Helice = 8,
        AreteType_GenericBezier = 9,
        /// <summary>
        /// Casting 11 or more to this enum yields a value that names no member.
        /// </summary>
        AreteType_Nurbs = 10,
    }
}
