/*
 * Names the fields of a manholes table; members take default values 0 (PipesId) through 25
 * (ManholesIl) in declaration order.
 */
namespace IfcDabaBase
{
    /// <summary>
    /// Inserting or reordering members shifts every later underlying value, so any stored integer
    /// form of these fields would change.
    /// </summary>
    public enum TableManholesField
    {
        PipesId,
        ManholesId,
        ManholesName,
        ManholesX,
        ManholesY,
        ManholesStation,            
        ManholesElevation,            
        InvertLevel,            
        Drope,            
        Slope,           
        Diameter,            
        Size,            
        Pop,            
        Height,          
        Ip,          
        ManholesCoordinate,
        Ground,
        Shape,
        InverLevel2,
        Type,
        Discharge,
        WallThick,
        Receptor,
        ProfileSize,
        ManholesMaterial,
        ManholesIl
    }
}
