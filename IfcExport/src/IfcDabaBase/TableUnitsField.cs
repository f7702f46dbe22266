/*
 * Names the four fields of a units table, valued 0 through 3 in order.
 */
namespace IfcDabaBase
{
    public enum TableUnitsField
    {
        Index,
        PipelinesType,
        UnitType,
        Unit
    }
}
