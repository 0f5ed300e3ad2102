/*
 * Two integer codes; the default value 0 is ApproximationType_Ligne.
 */
namespace TelvaBex
{
    public enum MGEOMApproximationType_e
    {
        ApproximationType_Ligne = 0,
        ApproximationType_Arc = 1,
    }
}
