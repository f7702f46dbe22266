/*
 * Holds one coordinate triple, keeping each axis as text rather than numbers.
 */
namespace IfcDabaBase
{
    public struct CoorXYZ
    {
        public string X;
        public string Y;
        public string Z;
    }
}
