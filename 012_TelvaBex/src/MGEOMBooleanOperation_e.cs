/*
 * Codes 1 to 3; the default value 0 matches no member.
 */
namespace TelvaBex
{
    public enum MGEOMBooleanOperation_e
    {
        BooleanOperation_Union = 1,
        BooleanOperation_Intersection = 2,
        BooleanOperation_Difference = 3,
    }
}
