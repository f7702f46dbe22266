/*
 * Declares PipesTypesItem, a plain holder of nine string properties with no behavior, and nothing
 * in this file reads or fills them.
 */
using System.Data.OleDb;

namespace IfcDabaBase
{
    public class PipesTypesItem
    {
        public string PipesType { get; set; }
        public string Midot { get; set; }
        public string Cover { get; set; }
        public string KeepSlopes { get; set; }
        public string PipeCover{ get; set; }
        public string AutoDrops{ get; set; }
        public string SlopeCalculation { get; set; }
        public string PipesDevision { get; set; }
        public string ExternalDrop { get; set; }
    }
}
