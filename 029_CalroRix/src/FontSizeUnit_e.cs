/*
 * Lists font size units; each member has an explicit value, so reordering changes nothing.
 */
namespace CalroRix
{
    public enum FontSizeUnit_e
    {
        FontSizeUnit_INCH = 2,
        FontSizeUnit_MM = 1,
        FontSizeUnit_MODELINCH = 5,
        FontSizeUnit_MODELMM = 4,
        FontSizeUnit_PIXEL = 0,
        FontSizeUnit_POINT = 3
    }
}
