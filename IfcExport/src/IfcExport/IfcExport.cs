/*
 * Plain data types that hold geometry and properties for export. Points group into polygons, and
 * polygons and named property sets group into proxy objects. A manhole record holds scalar
 * dimensions plus a bottom and a top section, each with four points and a polygon. The types have
 * no behaviour beyond construction, and every field is public and mutable.
 */
using System;
using System.Collections.Generic;

namespace IfcExport
{
    /// <summary>
    /// Because this is a struct, assigning it copies it. The PointXYZ and Polygon fields in Bottom
    /// and Top are class references, though, so copies share those objects.
    /// </summary>
    public struct ManHole3d
    {
        public double manholeGround { get; set; }
        public double manholeCenterHeight { get; set; }
        public double manholeDiameter { get; set; }
        public double manholeRadius { get; set; }
        public struct Bottom
        {
            public double manholeCenterX { get; set; }
            public double manholeCenterY { get; set; }
            public double manholeCenterZ { get; set; }
            public PointXYZ pt1;
            public PointXYZ pt2;
            public PointXYZ pt3;
            public PointXYZ pt4;
            public Polygon polygon;
        };
        public struct Top
        {
            public double manholeCenterZ { get; set; }
            public PointXYZ pt1;
            public PointXYZ pt2;
            public PointXYZ pt3;
            public PointXYZ pt4;
            public Polygon polygon;
        };
        public Bottom bottom;
        public Top top;
    };

    public class BuildingElementProxyWithPolygons
    {
        public string proxyName { get; set; }
        public string proxyDescription { get; set; }
        public string object_id { get; set; }
        public int idBuildingElementProxy { get; set; }
        public string ifcRelContainedInSpatialStructure { get; set; }

        public List<ProxyPropertySet> ifcProxyPropertiesSets = new List<ProxyPropertySet>();
        public List<Polygon> polygonsInProxy = new List<Polygon>();
        /// <summary>
        /// Unlike the two lists above, this has no initializer, so it stays null until something
        /// assigns it.
        /// </summary>
        public List<string> stringsForIfc;
    }

    public class ProxyPropertySet
    {
        public string propertySetName { get; set; }
        public List<ProxyProperty> ifcProxyProperties = new List<ProxyProperty>();
    }

    public class ProxyProperty
    {
        public string PropertyName;
        public string PropertyValue;

        public ProxyProperty(string variable, string value)
        {
            PropertyName = variable;
            PropertyValue = value;
        }
    }

    public class Polygon
    {
        public List<PointXYZ> points = new List<PointXYZ>();
    }
    public class PointXYZ
    {
        public double x { get; set; }
        public double y { get; set; }
        public double z { get; set; }

        public double CircleCosinusXZ { get; set; }
        public double CircleSinusY { get; set; }

        public PointXYZ()
        {
            x = 0;
            y = 0;
            z = 0;
        }
        public PointXYZ(double newX, double newY, double newZ)
        {
            x = newX;
            y = newY;
            z = newZ;
        }
        public PointXYZ(string newX, string newY, string newZ)
        {
            x = Convert.ToDouble(newX);
            y = Convert.ToDouble(newY);
            z = Convert.ToDouble(newZ);
        }
    }
}
