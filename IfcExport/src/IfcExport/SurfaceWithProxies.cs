/*
 * Groups a named, typed surface with one proxy object that collects its polygons.
 * AddProxyFromTriangles turns each triangle into a three-point polygon, keeping pt1, pt2, pt3
 * order, and appends it to proxyOfSurface. Repeated calls therefore accumulate polygons rather
 * than replacing earlier ones.
 */
using System.Collections.Generic;

namespace IfcExport
{
    public class SurfaceWithProxies
    {
        public string SurfaceName { get; set; }
        public string SurfaceType { get; set; }
        /// <summary>
        /// Created together with the surface, so AddProxyFromTriangles can append to it without
        /// first checking for null.
        /// </summary>
        public BuildingElementProxyWithPolygons proxyOfSurface = new BuildingElementProxyWithPolygons();
        public void AddProxyFromTriangles(List<Triangle> triangles)
        {
            BuildingElementProxyWithPolygons proxy = new BuildingElementProxyWithPolygons();
            // An empty list adds nothing, and a null list throws on Count.
            for (int i = 0; i < triangles.Count; i++)
            {
                Triangle triangle = triangles[i];
                Polygon pg = new Polygon();
                pg.points.Add(triangle.pt1);
                pg.points.Add(triangle.pt2);
                pg.points.Add(triangle.pt3);
                this.proxyOfSurface.polygonsInProxy.Add(pg);
            }
            proxy.proxyName = "Triangles";
            proxy.proxyDescription = string.Format("Quantity: {0}", triangles.Count);
        }
    }

}
