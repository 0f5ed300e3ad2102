/*
 * Nine result codes running from -1 to 7.
 */
namespace TelvaBex
{
    public enum MGEOMPositionRelativePLine_e
    {
        Position_Erreur = -1,
        /// <summary>
        /// This member holds 0, so default(MGEOMPositionRelativePLine_e) is this member, not
        /// Position_Erreur.
        /// </summary>
        Position_DisjointsStrict = 0,
        Position_Intersection = 1,
        Position_ContientStrict = 2,
        Position_IncluStrict = 3,
        Position_Confondus = 4,
        Position_Disjoints = 5,
        Position_Contient = 6,
        Position_Inclu = 7,
    }
}
