/*
 * Names the fields of a pipes list table, valued 0 (PipesId) through 9 (MhPrefNew).
 */
namespace IfcDabaBase
{
    public enum TablePipesListField
    {
        PipesId,
        PipesName,
        PipesElevation,
        FirstNumber,
        UpdateFlag,
        PipesType,
        PipesProfile,
        MhPref,
        Smooth,
        MhPrefNew
    }
}
