/*
 * Names the fields of a pipe types table, valued 0 (PipesType) through 8 (ExternalDrop).
 */
namespace IfcDabaBase
{
    public enum TablePipesTypesField
    {
        PipesType,
        Midot,
        Cover,
        KeepSlopes,
        PipeCover,
        AutoDrops,
        SlopeCalculation,
        PipesDevision,
        ExternalDrop

    }
}
