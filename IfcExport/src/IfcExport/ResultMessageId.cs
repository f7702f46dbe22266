/*
 * Identifies a result outcome: None is 0 and SurfaceFilesDontExist is 1.
 */
namespace IfcExport
{
    public enum ResultMessageId
    {
        None, SurfaceFilesDontExist
    }
}
