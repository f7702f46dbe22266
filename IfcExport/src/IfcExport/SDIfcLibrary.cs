/*
 * Turns pipeline data (pipes and manholes) and a triangulated ground surface into IFC files
 * written as ISO 10303-21 text, and can also write the surface as LandXML. Pipes and manholes
 * first become proxies that hold polygon loops and named property sets; the surface is read from
 * .tco, .cor and .tri text files into a list of Triangle objects. The save methods then write a
 * fixed project, site and building block, one building storey per pipeline or surface, and for
 * each proxy a block of entities produced by one of the two ground-floor proxy builders. Every
 * STEP entity id after the fixed block is taken from the running count of output lines, so entries
 * have to be appended in exactly the order the code uses. GlobalId texts come from the static
 * counter lastTickForIfcGUID, which every writer and proxy builder increments before use.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using IfcDabaBase;
namespace IfcExport
{
    /// <summary>
    /// Its methods share only the static lastTickForIfcGUID counter, so any instance can run any
    /// export, and GlobalId texts keep rising across all exports made in the same process.
    /// </summary>
    public class SDIfcLibrary
    {
        /// <summary>
        /// Selects the map reference written by
        /// SaveProxiesOfPipeLineItemsAndSurfacesToIfcForInfraworks: only XY_CM and IsraeliGrid add
        /// an IFCPROJECTEDCRS and an IFCMAPCONVERSION, while Default, LL84, XY_MM and XY_M add
        /// nothing, so for those the file carries no map reference at all.
        /// </summary>
        public enum CoordinateSystem
        {
            Default = 0,
            IsraeliGrid,
            LL84,
            XY_MM,
            XY_CM,
            XY_M
        }
        /// <summary>
        /// Builds pipeline proxies, optionally reads the surface from dbFilePath plus the .cor,
        /// .tri and .tco extensions, and writes everything into one IFC4X1 file at newIFCfilepath,
        /// always with the IsraeliGrid map conversion. It returns false only when the surface was
        /// requested and one of the three surface files is missing, in which case resultMessageId
        /// holds SurfaceFilesDontExist; otherwise it returns true.
        /// </summary>
        public bool ExportPipTriCorTcoToIFC(List<IfcDabaBase.PipelineItem> checkedPipeLinesItems, string dbFilePath, bool saveSurface, string newIFCfilepath, ref ResultMessageId resultMessageId)
        {
            //create proxies of pipelines
            List<PipeLineItemWithProxies> pipeLineItemWithProxies = CreatePipeLineItemWithProxies(checkedPipeLinesItems);

            //create proxy of surface
            SurfaceWithProxies surfaceWithProxies = new SurfaceWithProxies();
            // When saveSurface is false the SurfaceWithProxies stays empty, and the writer skips
            // its whole surface section because it receives the same flag.
            if (saveSurface)
            {
                // A null list means a surface file was missing; returning at once means no IFC
                // file is written at all, not even the pipelines that were already converted
                // above.
                List<Triangle> triangles = TriCorTcoToTriangles(dbFilePath, ref resultMessageId);
                if (triangles == null) { return false; }
                surfaceWithProxies.AddProxyFromTriangles(triangles);
            }

            //save all proxies (of pipelines and surface) to Ifc
            {
                // The writer takes resultMessageId by ref but never assigns it, so the caller sees
                // whatever value it held before this call or the one the surface reader set.
                SaveProxiesOfPipeLineItemsAndSurfacesToIfcForInfraworks(pipeLineItemWithProxies, surfaceWithProxies, saveSurface, newIFCfilepath, ref resultMessageId, CoordinateSystem.IsraeliGrid);
            }

            return true;
        }
        /// <summary>
        /// Converts each PipelineItem into a PipeLineItemWithProxies whose proxy list holds all of
        /// its pipes first, in input order, followed by the manholes that pass the name filter.
        /// Each proxy carries polygon loops for its geometry and two property sets. The output
        /// keeps the input order with one entry per pipeline, and an entry is added even when the
        /// pipeline yields no proxy.
        /// </summary>
        public List<PipeLineItemWithProxies> CreatePipeLineItemWithProxies(List<IfcDabaBase.PipelineItem> pipelinesItems)
        {
            List<PipeLineItemWithProxies> pipeLineItemWithProxies = new List<PipeLineItemWithProxies>();

            for (int i = 0; i < pipelinesItems.Count; i++)
            {
                IfcDabaBase.PipelineItem pipeLineItem = pipelinesItems.ElementAt(i);
                PipeLineItemWithProxies pipeLineItemWithProxy = new PipeLineItemWithProxies();

                pipeLineItemWithProxy.PipeLineItemName = pipeLineItem.Name;
                // The type is kept as text because the writers paste it straight into the storey
                // description after 'Pipeline - '.
                pipeLineItemWithProxy.PipeLineType = pipeLineItem.Type.ToString();

                // pipe
                for (int ii = 0; ii < pipeLineItem.Pipes.Count; ii++)
                {
                    IfcDabaBase.Pipe pipeFromAlreVan = pipeLineItem.Pipes[ii];

                    // 24 points per end circle give two end loops and 24 side quads, so every pipe
                    // proxy holds 26 polygons.
                    Pipe3d pipe3d = CreatePolyloopsForPipe(pipeFromAlreVan, 24);

                    BuildingElementProxyWithPolygons pipeProxy = CreateBuildingElementProxyForPipe(pipe3d);

                    // Properties for Building explorer
                    {
                        // 'PipeForIfc' carries Diameter, Length, Material, Slope and WallThickness
                        // straight from the pipe; the 'Pipe' set built next carries a wider list
                        // in which most values are empty and are later printed as '-'.
                        ProxyPropertySet PipeForIfc = new ProxyPropertySet();
                        PipeForIfc.propertySetName = "PipeForIfc";
                        List<ProxyProperty> CreateProxyProperties_PipesForIFCListProp = CreateProxyProperties_PipesForIFC(pipeFromAlreVan);
                        PipeForIfc.ifcProxyProperties = CreateProxyProperties_PipesForIFCListProp;
                        pipeProxy.ifcProxyPropertiesSets.Add(PipeForIfc);

                        ProxyPropertySet PipeProp = new ProxyPropertySet();
                        PipeProp.propertySetName = "Pipe";
                        List<ProxyProperty> CreatePipeProp = CreateProxyProperties_Pipes(pipeFromAlreVan);
                        PipeProp.ifcProxyProperties = CreatePipeProp;
                        pipeProxy.ifcProxyPropertiesSets.Add(PipeProp);

                        // proeprties
                        pipeProxy.proxyName = "";
                        // With an empty proxyName, StepString returns an empty text, so the
                        // IFCBUILDINGELEMENTPROXY Name of every pipe is ''; only the description
                        // tells pipes from manholes.
                        pipeProxy.proxyDescription = "Pipe segment";
                    }

                    pipeLineItemWithProxy.proxiesOfPipeLineItem.Add(pipeProxy);
                }

                // manhole
                for (int ii = 0; ii < pipeLineItem.Manholes.Count; ii++)
                {
                    IfcDabaBase.Manhole manhole = pipeLineItem.Manholes[ii];

                    // Manholes whose name contains '+' get no proxy and no property sets here, so
                    // they never reach any writer.
                    if (!manhole.Name.Contains("+"))
                    {
                        // Besides building the geometry, this call upper-cases manhole.Size on the
                        // caller's object.
                        BuildingElementProxyWithPolygons manholeProxy = CreateBuildingElementProxyForManHole(manhole);
                        //----------------
                        // Properties for POC
                        //----------------
                        ProxyPropertySet manholeForIfc = new ProxyPropertySet();
                        manholeForIfc.propertySetName = "ManholeForIfc";
                        List<ProxyProperty> manholeForIfcPropertyPocList = CreateProxyProperties_ManholeForIfc(manhole);
                        manholeForIfc.ifcProxyProperties = manholeForIfcPropertyPocList;
                        //
                        manholeProxy.ifcProxyPropertiesSets.Add(manholeForIfc);
                        //
                        ProxyPropertySet StructuresPropStruct = new ProxyPropertySet();
                        StructuresPropStruct.propertySetName = "Structures"; // existing set name for Structures
                        List<ProxyProperty> StructuresFromManholePropertyList = CreateProxyProperties_Manhole(manhole);
                        StructuresPropStruct.ifcProxyProperties = StructuresFromManholePropertyList;
                        manholeProxy.ifcProxyPropertiesSets.Add(StructuresPropStruct);

                        // Unlike pipes, manhole proxies are named after the manhole, so that name
                        // shows up as the IFC Name of the proxy.
                        manholeProxy.proxyName = manhole.Name;
                        manholeProxy.proxyDescription = "Manhole";

                        pipeLineItemWithProxy.proxiesOfPipeLineItem.Add(manholeProxy);
                    }

                }

                // Added even when it holds no proxies; the writers then emit a storey whose
                // containment list is empty, written as ().
                pipeLineItemWithProxies.Add(pipeLineItemWithProxy);
            }
            return pipeLineItemWithProxies;
        }
        /// <summary>
        /// Pipelines only: builds the proxies and hands them to SaveProxiesToIfc, which writes an
        /// IFC2X3 file under a time-based name and opens it through the shell. It always returns
        /// true; parse and file errors propagate as exceptions.
        /// </summary>
        public bool ExportPipToIFC(List<IfcDabaBase.PipelineItem> pipelinesItems)
        {
            List<PipeLineItemWithProxies> pipeLineItemWithProxies = CreatePipeLineItemWithProxies(pipelinesItems);

            // Save all proxies of pipelines to Ifc
            {
                SaveProxiesToIfc(pipeLineItemWithProxies);
            }

            return true;
        }
        /// <summary>
        /// Reads the surface the same way as TriCorTcoToTriangles but from three explicit paths and
        /// with no existence checks, so a missing file throws from File.ReadAllLines instead of
        /// setting resultMessageId. The points and triangles then go to ExportToLandXML, and its
        /// result is returned.
        /// </summary>
        public bool TriCorSurfacesToLandXML(string corFile, string triFile, string tcoFile, string landXmlFilePath, ref ResultMessageId resultMessageId)
        {
            // get starting number
            string[] textInTcoFile = System.IO.File.ReadAllLines(tcoFile);
            List<double> tcoLevels = new List<double>();
            for (int i = 0; i < textInTcoFile.Length; i++)
            {
                string line = textInTcoFile[i];
                if (line.Length > 0)
                {
                    // Collapses runs of spaces so that Split(' ') yields no empty fields after the
                    // trims, e.g. '  1   2  3  4' becomes '1 2 3 4'. Tabs are not touched, so
                    // fields must be separated by spaces.
                    while (line.Contains("  ")) { line = line.Replace("  ", " "); }
                    line = line.TrimEnd(' ');
                    line = line.TrimStart(' ');
                    string[] values = line.Split(' ');
                    // Only lines with at least four fields count, and the fourth field is taken as
                    // a level; blank lines were already skipped by the length check above.
                    if (values.Length >= 4)
                    {
                        double level = Convert.ToDouble(values[3]);
                        tcoLevels.Add(level);
                    }
                }
            }
            // Needs at least one level, otherwise tcoLevels[0] throws ArgumentOutOfRangeException.
            // Convert.ToInt16 rounds halves to even and throws OverflowException outside -32768 to
            // 32767.
            int minTcoLevel = Convert.ToInt16(tcoLevels[0]);
            // Finds the minimum of the rounded levels. Example: 12.4, 8.6 and 10 round to 12, 9
            // and 10, so the minimum is 9.
            for (int i = 0; i < tcoLevels.Count; i++)
            {
                int convertValue = Convert.ToInt16(tcoLevels[i]);
                if (minTcoLevel > convertValue) { minTcoLevel = convertValue; }
            }
            // With the minimum 9 from the example above the offset is 259, and every cor z is
            // raised by it.
            int lowestPointWithOffset = minTcoLevel + 250;


            // read cor and tri and save to lanxml
            string[] triLines = System.IO.File.ReadAllLines(triFile);
            string[] corLines = System.IO.File.ReadAllLines(corFile);
            List<PointXYZ> pointsCoordinates = new List<PointXYZ>();
            List<Triangle> triangles = new List<Triangle>();

            // There is no blank-line check here: every cor line needs at least three
            // space-separated numbers, or values[2] throws. The list order is the cor line order,
            // and the triangle point numbers refer to it.
            for (int i = 0; i < corLines.Length; i++)
            {
                string line = corLines[i];
                while (line.Contains("  ")) { line = line.Replace("  ", " "); }
                line = line.TrimEnd(' ');
                line = line.TrimStart(' ');
                string[] values = line.Split(' ');
                // z is divided by 100 and then lifted by the offset: a raw 1234 with offset 259
                // gives 12.34 + 259 = 271.34, written '271.340'. x and y are only rounded to three
                // decimals and are not scaled.
                double value3 = (Convert.ToDouble(values[2])) / 100 + lowestPointWithOffset;
                string value31UpTo3digits = MillimetersFix3Digits(values[0]);
                string value32UpTo3digits = MillimetersFix3Digits(values[1]);
                string value33UpTo3digits = MillimetersFix3Digits(value3.ToString());
                pointsCoordinates.Add(new PointXYZ(value31UpTo3digits, value32UpTo3digits, value33UpTo3digits));
            }

            for (int i = 0; i < triLines.Length; i++)
            {
                string line = triLines[i];
                while (line.Contains("  ")) { line = line.Replace("  ", " "); }
                line = line.TrimEnd(' ');
                line = line.TrimStart(' ');
                string[] values = line.Split(' ');
                string value1 = values[0];
                string value2 = values[1];
                string value3 = values[2];
                // The three fields stay text; Triangle receives the whole point list so it can
                // resolve them itself.
                triangles.Add(new Triangle(value1, value2, value3, pointsCoordinates));
            }

            return ExportToLandXML(pointsCoordinates, triangles, landXmlFilePath, ref resultMessageId);
        }
        /// <summary>
        /// Reads the surface stored as three text files sharing the dbFilePath stem. Each file is
        /// checked just before it is read, so a missing .tco stops before anything is parsed and a
        /// missing .tri stops only after the points are built; in either case resultMessageId
        /// becomes SurfaceFilesDontExist and null is returned. Other read or parse errors throw.
        /// </summary>
        public List<Triangle> TriCorTcoToTriangles(string dbFilePath, ref ResultMessageId resultMessageId)
        {
            string corFile = dbFilePath + ".cor";
            string triFile = dbFilePath + ".tri";
            string tcoFile = dbFilePath + ".tco";

            // z: CM to meters, rising to upper 250

            // get starting number
            if (!File.Exists(tcoFile)) { resultMessageId = ResultMessageId.SurfaceFilesDontExist; return null; }
            string[] textInTcoFile = System.IO.File.ReadAllLines(tcoFile);
            List<double> tcoLevels = new List<double>();
            for (int i = 0; i < textInTcoFile.Length; i++)
            {
                string line = textInTcoFile[i];
                if (line.Length > 0)
                {
                    while (line.Contains("  ")) { line = line.Replace("  ", " "); }
                    line = line.TrimEnd(' ');
                    line = line.TrimStart(' ');
                    string[] values = line.Split(' ');
                    if (values.Length >= 4)
                    {
                        double level = Convert.ToDouble(values[3]);
                        tcoLevels.Add(level);
                    }
                }
            }
            // Same rule as in TriCorSurfacesToLandXML: at least one tco line with four fields is
            // required, and each level must still fit in Int16 after rounding.
            int minTcoLevel = Convert.ToInt16(tcoLevels[0]);
            for (int i = 0; i < tcoLevels.Count; i++)
            {
                int convertValue = Convert.ToInt16(tcoLevels[i]);
                if (minTcoLevel > convertValue) { minTcoLevel = convertValue; }
            }
            int lowestPointWithOffset = minTcoLevel + 250;


            // read cor and tri

            if (!File.Exists(corFile)) { resultMessageId = ResultMessageId.SurfaceFilesDontExist; return null; }
            string[] corLines = System.IO.File.ReadAllLines(corFile);
            List<PointXYZ> pointsCoordinates = new List<PointXYZ>();
            for (int i = 0; i < corLines.Length; i++)
            {
                string line = corLines[i];
                while (line.Contains("  ")) { line = line.Replace("  ", " "); }
                line = line.TrimEnd(' ');
                line = line.TrimStart(' ');
                string[] values = line.Split(' ');
                // Example of the unit change: a raw z of -50 with offset 259 gives -0.5 + 259 =
                // 258.5, written '258.500'.
                double value3 = (Convert.ToDouble(values[2])) / 100 + lowestPointWithOffset;
                string value31UpTo3digits = MillimetersFix3Digits(values[0]);
                string value32UpTo3digits = MillimetersFix3Digits(values[1]);
                string value33UpTo3digits = MillimetersFix3Digits(value3.ToString());
                pointsCoordinates.Add(new PointXYZ(value31UpTo3digits, value32UpTo3digits, value33UpTo3digits));
            }

            // The .tri file is checked only after the cor points have been read and formatted, so
            // a missing .tri still costs the whole cor parse.
            if (!File.Exists(triFile)) { resultMessageId = ResultMessageId.SurfaceFilesDontExist; return null; }
            string[] triLines = System.IO.File.ReadAllLines(triFile);
            List<Triangle> triangles = new List<Triangle>();
            for (int i = 0; i < triLines.Length; i++)
            {
                string line = triLines[i];
                while (line.Contains("  ")) { line = line.Replace("  ", " "); }
                line = line.TrimEnd(' ');
                line = line.TrimStart(' ');
                string[] values = line.Split(' ');
                string value1 = values[0];
                string value2 = values[1];
                string value3 = values[2];
                triangles.Add(new Triangle(value1, value2, value3, pointsCoordinates));
            }

            // The list is empty, not null, when the tri file has no lines; callers test only for
            // null, so an empty surface still gets written.
            return triangles;
        }
        /// <summary>
        /// Surface-only IFC export: it returns false only when a surface file is missing, otherwise
        /// the result of ExportTrianglesToIFC, which is always true.
        /// </summary>
        public bool TriCorSurfacesToIFC(string dbFilePath, ref ResultMessageId resultMessageId)
        {
            List<Triangle> triangles = TriCorTcoToTriangles(dbFilePath, ref resultMessageId);
            if (triangles == null) { return false; }
            return ExportTrianglesToIFC(triangles);
        }
        /// <summary>
        /// Wraps the triangles in one surface proxy and writes it with
        /// SaveSurfaceTrianglesProxyToIfc, which chooses its own time-based path and opens the file
        /// through the shell.
        /// </summary>
        public bool ExportTrianglesToIFC(List<Triangle> triangles)
        {
            SurfaceWithProxies surfaceWithProxies = new SurfaceWithProxies();
            surfaceWithProxies.AddProxyFromTriangles(triangles);
            SaveSurfaceTrianglesProxyToIfc(surfaceWithProxies);
            return true;
        }
        /// <summary>
        /// Writes a LandXML 1.0 TIN surface named 'Eg' line by line: a fixed header with the
        /// coordinate system and metric units, then every point, then every face, and returns true.
        /// File.WriteAllLines overwrites an existing file. Point ids are the zero-based list index,
        /// so faces match the points only if the Triangle point numbers count from zero in cor
        /// order.
        /// </summary>
        public bool ExportToLandXML(List<PointXYZ> pointsCoordinates, List<Triangle> triangles, string landXmlFilePath, ref ResultMessageId resultMessageId)
        {
            List<string> allTextFromLandXmlFlie = new List<string>();

            allTextFromLandXmlFlie.Add("<?xml version=\"1.0\"?>");
            allTextFromLandXmlFlie.Add("<LandXML xmlns=\"http://www.landxml.org/schema/LandXML-1.0\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"http://www.landxml.org/schema/LandXML-1.0 http://www.landxml.org/schema/LandXML-1.0/LandXML-1.0.xsd\" date=\"2023-06-25\" time=\"18:42:52\" version=\"1.0\" language=\"English\" readOnly=\"false\">");
            // Fixed coordinate reference text, EPSG 2039, written the same whatever the data
            // holds.
            allTextFromLandXmlFlie.Add("<CoordinateSystem desc=\"Israel 1993 / Israeli TM Grid\" epsgCode=\"2039\" ogcWktCode=\"PROJCS[&quot;Israel.IsraeliGrid&quot;,GEOGCS[&quot;Israel.LL&quot;,DATUM[&quot;Israel&quot;,SPHEROID[&quot;GRS1980&quot;,6378137.000,298.25722210],TOWGS84[-48.0000,55.0000,52.0000,0.000000,0.000000,0.000000,0.00000000]],PRIMEM[&quot;Greenwich&quot;,0],UNIT[&quot;Degree&quot;,0.017453292519943295]],PROJECTION[&quot;Transverse_Mercator&quot;],PARAMETER[&quot;false_easting&quot;,219529.584],PARAMETER[&quot;false_northing&quot;,626907.390],PARAMETER[&quot;scale_factor&quot;,1.000006700000],PARAMETER[&quot;central_meridian&quot;,35.20451694444445],PARAMETER[&quot;latitude_of_origin&quot;,31.73439361111111],UNIT[&quot;Meter&quot;,1.00000000000000]]\" horizontalDatum=\"Israel\" horizontalCoordinateSystemName=\"Israel.IsraeliGrid\" fileLocation=\"AutoCAD Map Zone Name\"></CoordinateSystem>");
            allTextFromLandXmlFlie.Add("\t<Units>");
            allTextFromLandXmlFlie.Add("\t\t<Metric areaUnit=\"squareMeter\" linearUnit=\"meter\" volumeUnit=\"cubicMeter\" temperatureUnit=\"celsius\" pressureUnit=\"milliBars\" diameterUnit=\"millimeter\" angularUnit=\"decimal degrees\" directionUnit=\"decimal degrees\"></Metric>");
            allTextFromLandXmlFlie.Add("\t</Units>");

            // The output path itself becomes the project name.
            allTextFromLandXmlFlie.Add("\t<Project name=\"" + landXmlFilePath + "\"></Project>");
            allTextFromLandXmlFlie.Add("\t<Application name=\"AlreVan\" desc=\"AlreVan\" manufacturer=\"Zenlevia Design\" version=\"2023\" manufacturerURL=\"www.sivandesign.com/products/alrevan/\" timeStamp=\"2023-01-01T12:00:00\"></Application>");
            allTextFromLandXmlFlie.Add("\t<Surfaces>");
            allTextFromLandXmlFlie.Add("\t\t<Surface name=\"Eg\">");
            allTextFromLandXmlFlie.Add("\t\t\t<SourceData></SourceData>");
            allTextFromLandXmlFlie.Add("\t\t\t<Definition surfType=\"TIN\">");
            allTextFromLandXmlFlie.Add("\t\t\t\t<Pnts>");
            PointXYZ point = new PointXYZ();
            for (int i = 0; i < pointsCoordinates.Count; i++)
            {
                point = pointsCoordinates[i];
                // y is written before x because LandXML point text lists northing, then easting,
                // then elevation; the first point comes out as <P id="0">y x z</P>.
                allTextFromLandXmlFlie.Add(string.Format("\t\t\t\t\t<P id=\"{0}\">{1} {2} {3}</P>", i, point.y, point.x, point.z));
            }
            allTextFromLandXmlFlie.Add("\t\t\t\t</Pnts>");
            allTextFromLandXmlFlie.Add("\t\t\t\t<Faces>");
            Triangle tri;
            for (int i = 0; i < triangles.Count; i++)
            {
                tri = triangles[i];
                // Each face prints the three point numbers as stored in its Triangle and in that
                // order, which also fixes the face winding.
                allTextFromLandXmlFlie.Add(string.Format("\t\t\t\t\t<F>{0} {1} {2}</F>", tri.pt1Number, tri.pt2Number, tri.pt3Number));
            }
            allTextFromLandXmlFlie.Add("\t\t\t\t</Faces>");
            allTextFromLandXmlFlie.Add("\t\t\t</Definition>");
            allTextFromLandXmlFlie.Add("\t\t</Surface>");
            allTextFromLandXmlFlie.Add("\t</Surfaces>");
            allTextFromLandXmlFlie.Add("</LandXML>");
            System.IO.File.WriteAllLines(landXmlFilePath, allTextFromLandXmlFlie);

            return true;
        }
        /// <summary>
        /// Property list for the 'Structures' set: fixed names in this order, with only
        /// ElementName, Height, ManholeNumber and SystemType filled from the manhole; the proxy
        /// builders print the empty ones as '-'.
        /// </summary>
        public List<ProxyProperty> CreateProxyProperties_Manhole(IfcDabaBase.Manhole manhole)
        {
            List<ProxyProperty> proxyPropertyList = new List<ProxyProperty>()
            {
                new ProxyProperty("Cost",""),
                new ProxyProperty("Description",""),
                new ProxyProperty("ElementName",manhole.Name),
                new ProxyProperty("Height",manhole.Height),
                new ProxyProperty("ItemNumber",""),
                new ProxyProperty("ManholeNumber",manhole.Id),
                new ProxyProperty("NetworkName",""),
                new ProxyProperty("Phase",""),
                new ProxyProperty("StatusDone",""),
                new ProxyProperty("SystemType",manhole.Type),
                new ProxyProperty("TopLev",""),
                new ProxyProperty("Units","")
            };
            return proxyPropertyList;
        }
        /// <summary>
        /// Five values for the 'ManholeForIfc' set, all taken from the manhole; values that hold a
        /// '.' and parse as numbers are later rounded to three decimals by the proxy builders.
        /// </summary>
        public List<ProxyProperty> CreateProxyProperties_ManholeForIfc(IfcDabaBase.Manhole manhole)
        {
            List<ProxyProperty> proxyPropertyList = new List<ProxyProperty>()
            {
                new ProxyProperty("Name",manhole.Name),
                new ProxyProperty("Height",manhole.Height),
                new ProxyProperty("Size",manhole.Size),
                new ProxyProperty("InvertLevel",manhole.InvertLevel),
                new ProxyProperty("Station",manhole.Station)
            };
            return proxyPropertyList;
        }
        /// <summary>
        /// Property list for the 'Pipe' set: only Material and PipeLength come from the pipe, the
        /// rest are empty placeholders.
        /// </summary>
        public List<ProxyProperty> CreateProxyProperties_Pipes(IfcDabaBase.Pipe pipe)
        {
            List<ProxyProperty> proxyPropertyList = new List<ProxyProperty>()
            {
                new ProxyProperty("Cost",""),
                new ProxyProperty("Description",""),
                new ProxyProperty("Handle",""),
                new ProxyProperty("ItemNumber",""),
                new ProxyProperty("Material",pipe.Material),
                new ProxyProperty("Phase",""),
                new ProxyProperty("PipeCover",""),
                new ProxyProperty("PipeGrade",""),
                new ProxyProperty("PipeLength",pipe.Length),
                new ProxyProperty("StatusDone",""),
                new ProxyProperty("SystemType",""),
                new ProxyProperty("Total_Cost",""),
                new ProxyProperty("Units","")
            };
            return proxyPropertyList;
        }
        /// <summary>
        /// Property list for the 'PipeForIfc' set; each value comes from the pipe as is, and number
        /// formatting is left to the proxy builders.
        /// </summary>
        public List<ProxyProperty> CreateProxyProperties_PipesForIFC(IfcDabaBase.Pipe pipe)
        {
            List<ProxyProperty> proxyPropertyList = new List<ProxyProperty>()
            {
                new ProxyProperty("Diameter",pipe.Diameter),
                new ProxyProperty("Length",pipe.Length),
                new ProxyProperty("Material",pipe.Material),
                new ProxyProperty("Slope",pipe.Slope),
                new ProxyProperty("WallThickness",pipe.WallThick)
            };
            return proxyPropertyList;
        }
        public string MillimetersFix3Digits(string forRounding)
        {
            double doubleValue = Convert.ToDouble(forRounding);
            string fixedStringProperty1 = string.Format("{0:0.000}", doubleValue);
            return fixedStringProperty1;
        }
        /// <summary>
        /// The text to write between the quotes of a STEP string (ISO 10303-21): a quote is
        /// written as two quotes and a backslash as two backslashes. Null gives "".
        /// </summary>
        public static string StepString(string text)
        {
            // Example: the text it's becomes it''s, which then sits between the quotes as 'it''s'.
            return (text ?? "").Replace("\\", "\\\\").Replace("'", "''");
        }
        /// <summary>
        /// Diameter, length and both end points, with each coordinate rounded to three decimals as
        /// text; a coordinate that is not a number throws FormatException, since nothing here
        /// catches it.
        /// </summary>
        public List<ProxyProperty> CreateProxyProperties_PipeSegment(IfcDabaBase.Pipe pipe)
        {
            List<ProxyProperty> proxyPropertyList = new List<ProxyProperty>()
            {
                new ProxyProperty("Diameter",pipe.Diameter),
                new ProxyProperty("Length",pipe.Length),
                new ProxyProperty("x1", MillimetersFix3Digits(pipe.LocationBegin.X)),
                new ProxyProperty("y1", MillimetersFix3Digits(pipe.LocationBegin.Y)),
                new ProxyProperty("z1", MillimetersFix3Digits(pipe.LocationBegin.Z)),
                new ProxyProperty("x2", MillimetersFix3Digits(pipe.LocationEnd.X)),
                new ProxyProperty("y2", MillimetersFix3Digits(pipe.LocationEnd.Y)),
                new ProxyProperty("z2", MillimetersFix3Digits(pipe.LocationEnd.Z))
            };
            return proxyPropertyList;
        }
        /// <summary>
        /// Chooses the manhole shape from its Size text: a value with '/' such as '120/150' gives a
        /// box whose two sizes, divided by 100, are 1.2 and 1.5, while any other value such as
        /// '*120' has its leading '*' trimmed and gives a cylinder of diameter 120, which the
        /// cylinder builder scales later. Either way the returned proxy also carries a small
        /// cylinder on top.
        /// </summary>
        public BuildingElementProxyWithPolygons CreateBuildingElementProxyForManHole(IfcDabaBase.Manhole mh)
        {
            BuildingElementProxyWithPolygons mhproxy = new BuildingElementProxyWithPolygons();

            //define the type of manhole: circular or square 
            bool circularManHole = false;
            double manHoleSize = 1;
            double manHoleSize2 = 1;
            // Upper-cases Size on the passed manhole itself, so the caller sees the change after
            // this call.
            mh.Size = mh.Size.ToUpper();

            if (mh.Size.Contains("/"))  // "140.0" for simple manhole (cylinder) and "140.0/160.0" when we have also Top Frame.
            {
                circularManHole = false; // our manhole is complex. We build it as a cube. It has 2 sizes.
                string[] mhSizes = mh.Size.Split('/');
                manHoleSize = Convert.ToDouble(mhSizes[0]);
                manHoleSize2 = Convert.ToDouble(mhSizes[1]);

                manHoleSize /= 100;
                manHoleSize2 /= 100;
            }
            else
            {
                circularManHole = true; // our manhole is cylinder
                // The cylinder diameter is passed unscaled; the cylinder builder divides it by 200
                // to get the radius.
                manHoleSize = Convert.ToDouble(mh.Size.TrimStart('*'));
            }

            if (!circularManHole)
            {
                //input values:
                //xB, yB -> bottom.manholeCenterX, bottom.manholeCenterY
                //width/side, depth/side2
                //angle of rotation -> AngleRotate

                PointXYZ rotationDirectionBegin = new PointXYZ();
                rotationDirectionBegin.x = 0;
                rotationDirectionBegin.y = 0;
                PointXYZ rotationDirectionEnd = new PointXYZ();
                rotationDirectionEnd.x = 1;
                rotationDirectionEnd.y = 1;
                // The sizes are full widths, already divided by 100; the box builder halves them
                // to get offsets from the centre.
                mhproxy = CreateBuildingElementProxyForManHoleBaseCube(mh, rotationDirectionBegin, rotationDirectionEnd, manHoleSize, manHoleSize2);
            }
            else
            {
                //input values:
                //xB, yB -> bottom.manholeCenterX, bottom.manholeCenterY
                //size      
                mhproxy = CreateBuildingElementProxyForManHoleBaseCylinder(mh, manHoleSize);
            }

            return mhproxy;
        }
        /// <summary>
        /// Builds a manhole as a 24-sided cylinder standing on the bottom centre (X, Y, Z) and
        /// rising by Height, with radius Size/200 (120 gives 0.6), plus a 0.3-radius, 0.2-high
        /// cylinder on top of it. An empty Z means 0 and an empty Height leaves the ManHole3d
        /// default; X and Y must parse as numbers.
        /// </summary>
        public BuildingElementProxyWithPolygons CreateBuildingElementProxyForManHoleBaseCylinder(IfcDabaBase.Manhole mh, double manHoleDiameter)
        {
            ManHole3d mhmesh = new ManHole3d() { };


            if (!string.IsNullOrEmpty(mh.Ground))
            {
                mhmesh.manholeGround = Convert.ToDouble(mh.Ground);
            }
            if (!string.IsNullOrEmpty(mh.Height))
            {
                mhmesh.manholeCenterHeight = Convert.ToDouble(mh.Height);
            }

            mhmesh.manholeDiameter = manHoleDiameter;
            mhmesh.manholeRadius = mhmesh.manholeDiameter / 2 / 100;

            mhmesh.bottom.manholeCenterX = Convert.ToDouble(mh.X);
            mhmesh.bottom.manholeCenterY = Convert.ToDouble(mh.Y);

            if (string.IsNullOrEmpty(mh.Z))
            {
                mhmesh.bottom.manholeCenterZ = 0;
            }
            else
            {
                mhmesh.bottom.manholeCenterZ = Convert.ToDouble(mh.Z);
            }

            mhmesh.bottom.pt1 = new PointXYZ();
            mhmesh.bottom.pt1.x = mhmesh.bottom.manholeCenterX + mhmesh.manholeRadius;
            mhmesh.bottom.pt1.y = mhmesh.bottom.manholeCenterY + mhmesh.manholeRadius;
            mhmesh.bottom.pt1.z = mhmesh.bottom.manholeCenterZ;

            mhmesh.bottom.pt2 = new PointXYZ();
            mhmesh.bottom.pt2.x = mhmesh.bottom.manholeCenterX + mhmesh.manholeRadius;
            mhmesh.bottom.pt2.y = mhmesh.bottom.manholeCenterY - mhmesh.manholeRadius;
            mhmesh.bottom.pt2.z = mhmesh.bottom.manholeCenterZ;

            mhmesh.bottom.pt3 = new PointXYZ();
            mhmesh.bottom.pt3.x = mhmesh.bottom.manholeCenterX - mhmesh.manholeRadius;
            mhmesh.bottom.pt3.y = mhmesh.bottom.manholeCenterY - mhmesh.manholeRadius;
            mhmesh.bottom.pt3.z = mhmesh.bottom.manholeCenterZ;

            mhmesh.bottom.pt4 = new PointXYZ();
            mhmesh.bottom.pt4.x = mhmesh.bottom.manholeCenterX - mhmesh.manholeRadius;
            mhmesh.bottom.pt4.y = mhmesh.bottom.manholeCenterY + mhmesh.manholeRadius;
            mhmesh.bottom.pt4.z = mhmesh.bottom.manholeCenterZ;



            ManHoleCylindrical_AxisEndPoint centerOfCylinder = new ManHoleCylindrical_AxisEndPoint { };
            centerOfCylinder.manholesX = mhmesh.bottom.manholeCenterX;
            centerOfCylinder.manholesY = mhmesh.bottom.manholeCenterY;
            centerOfCylinder.manholesZ = mhmesh.bottom.manholeCenterZ;

            int quantityOfPoints = 24;
            // The main body comes back as 26 polygons from the helper: two end loops and 24 side
            // quads.
            List<Polygon> polyLoopForManHoleCylinderCenter = CreatePolyloopsForManHoleCylinder(centerOfCylinder, mhmesh.manholeCenterHeight, mhmesh.manholeRadius, quantityOfPoints);

            BuildingElementProxyWithPolygons mhproxy = new BuildingElementProxyWithPolygons();
            mhproxy.polygonsInProxy = polyLoopForManHoleCylinderCenter;

            // The manhole id and the raw X and Y text are appended to object_id, e.g.
            // 'manholeID:7; (100, 200);  '.
            mhproxy.object_id += "manholeID:" + mh.Id + "; " + "(" + mh.X + ", " + mh.Y + ")" + ";  ";




            // A fresh axis point raised by the body height, so the top cylinder starts exactly
            // where the body ends.
            centerOfCylinder = new ManHoleCylindrical_AxisEndPoint { };
            centerOfCylinder.manholesX = mhmesh.bottom.manholeCenterX;
            centerOfCylinder.manholesY = mhmesh.bottom.manholeCenterY;
            centerOfCylinder.manholesZ = mhmesh.bottom.manholeCenterZ + mhmesh.manholeCenterHeight;

            double topHoleRadius3 = 0.3; //m
            double topHoleHeight3 = 0.2; //m

            List<Polygon> polyLoopForManHoleCylinderTop = CreatePolyloopsForManHoleCylinder(centerOfCylinder, topHoleHeight3, topHoleRadius3, quantityOfPoints);
            for (int k = 0; k < polyLoopForManHoleCylinderTop.Count; k++)
            {
                // The top polygons are appended after those of the body, giving 52 polygons in
                // all.
                mhproxy.polygonsInProxy.Add(polyLoopForManHoleCylinderTop[k]);
            }

            return mhproxy;
        }
        /// <summary>
        /// Returns the polygon loops of an upright cylinder: the bottom and top circles of
        /// quantityOfPoints points each, then one quad per side. Point i sits at angle 2πi/n from
        /// the +x direction; with n = 24 and i = 6 that is 90 degrees, so the point is (cx, cy +
        /// r). manholeRadiusCm is used as given, and the callers in this class pass values such as
        /// 0.6 and 0.3.
        /// </summary>
        public List<Polygon> CreatePolyloopsForManHoleCylinder(ManHoleCylindrical_AxisEndPoint bottomCenterPoint, double cylinderHeight, double manholeRadiusCm = 100, int quantityOfPoints = 24)
        {
            List<Polygon> polyLoop = new List<Polygon>();
            Polygon bottomCircle = new Polygon();
            Polygon topCircle = new Polygon();

            for (int i = 0; i < quantityOfPoints; i++)
            {
                double circleCosinusXZ = Math.Cos(2 * Math.PI * (float)(i) / (float)quantityOfPoints) * manholeRadiusCm;
                double circleSinusY = Math.Sin(2 * Math.PI * (float)(i) / (float)quantityOfPoints) * manholeRadiusCm;

                PointXYZ pointOfBottomCircle = new PointXYZ();
                pointOfBottomCircle.CircleSinusY = circleSinusY;
                pointOfBottomCircle.CircleCosinusXZ = circleCosinusXZ;
                pointOfBottomCircle.x = bottomCenterPoint.manholesX + pointOfBottomCircle.CircleCosinusXZ;
                pointOfBottomCircle.y = bottomCenterPoint.manholesY + pointOfBottomCircle.CircleSinusY;
                pointOfBottomCircle.z = bottomCenterPoint.manholesZ;
                bottomCircle.points.Add(pointOfBottomCircle);

                PointXYZ pointOfTopCircle = new PointXYZ();
                pointOfTopCircle.CircleSinusY = circleSinusY;
                pointOfTopCircle.CircleCosinusXZ = circleCosinusXZ;
                pointOfTopCircle.x = pointOfBottomCircle.x;
                pointOfTopCircle.y = pointOfBottomCircle.y;
                // Top points share x and y with the bottom points, so the side walls are vertical.
                pointOfTopCircle.z = pointOfBottomCircle.z + cylinderHeight;
                topCircle.points.Add(pointOfTopCircle);
            }
            polyLoop.Add(bottomCircle);
            polyLoop.Add(topCircle);

            // The last side wraps to point 0 so the ring closes: with n = 24, i = 23 pairs with 0.
            int controlValueForN = quantityOfPoints - 1;
            for (int i = 0; i < quantityOfPoints; i++)
            {
                int m = i + 1;
                if (i == controlValueForN) { m = 0; }

                Polygon tube = new Polygon();
                // Each side quad runs bottom i, top i, top m, bottom m.
                tube.points.Add(bottomCircle.points[i]);
                tube.points.Add(topCircle.points[i]);
                tube.points.Add(topCircle.points[m]);
                tube.points.Add(bottomCircle.points[m]);

                polyLoop.Add(tube);
            }

            return polyLoop;
        }
        /// <summary>
        /// Builds a rectangular manhole as a box: a bottom rectangle of size by size2 centred on
        /// (X, Y, Z), turned by Azimut and shifted along its own y axis by side·sin(AngleRotate/2),
        /// a top rectangle Height above it, four side walls, and the same small cylinder on top.
        /// Azimut and AngleRotate must parse as numbers and are used in radians by Math.Sin and
        /// Math.Cos; an empty Z leaves the ManHole3d default.
        /// </summary>
        public BuildingElementProxyWithPolygons CreateBuildingElementProxyForManHoleBaseCube(IfcDabaBase.Manhole mh, PointXYZ rotationDirectionBegin, PointXYZ rotationDirectionEnd, double manHoleSize, double manHoleSize2)
        {
            ManHole3d mhmesh = new ManHole3d() { };

            if (!string.IsNullOrEmpty(mh.Ground))
            {
                mhmesh.manholeGround = Convert.ToDouble(mh.Ground);
            }
            if (!string.IsNullOrEmpty(mh.Height))
            {
                mhmesh.manholeCenterHeight = Convert.ToDouble(mh.Height);
            }
            mhmesh.bottom.manholeCenterX = Convert.ToDouble(mh.X);
            mhmesh.bottom.manholeCenterY = Convert.ToDouble(mh.Y);
            if (!string.IsNullOrEmpty(mh.Z))
            {
                mhmesh.bottom.manholeCenterZ = Convert.ToDouble(mh.Z);
            }

            double azimut = Convert.ToDouble(mh.Azimut); // angle to the NORTH
            double angleRotation = Convert.ToDouble(mh.AngleRotate);

            double side = manHoleSize / 2;
            double side2 = manHoleSize2 / 2;
            // Example: a size of 1.4 gives side 0.7; with AngleRotate 0 the shift is 0, and with π
            // it is 0.7·sin(π/2) = 0.7.
            double deltaYfromRotation = side * Math.Sin(angleRotation / 2);
            // Corners go (-,+), (+,+), (+,-), (-,-) in local axes, so consecutive points walk
            // around the rectangle and the walls below can pair neighbours.
            mhmesh.bottom.pt1 = Transformate(mhmesh.bottom, -side, side2 + deltaYfromRotation, azimut);
            mhmesh.bottom.pt2 = Transformate(mhmesh.bottom, +side, side2 + deltaYfromRotation, azimut);
            mhmesh.bottom.pt3 = Transformate(mhmesh.bottom, +side, -side2 + deltaYfromRotation, azimut);
            mhmesh.bottom.pt4 = Transformate(mhmesh.bottom, -side, -side2 + deltaYfromRotation, azimut);

            mhmesh.bottom.polygon = new Polygon();
            mhmesh.bottom.polygon.points.Add(mhmesh.bottom.pt1);
            mhmesh.bottom.polygon.points.Add(mhmesh.bottom.pt2);
            mhmesh.bottom.polygon.points.Add(mhmesh.bottom.pt3);
            mhmesh.bottom.polygon.points.Add(mhmesh.bottom.pt4);
            BuildingElementProxyWithPolygons mhproxy = new BuildingElementProxyWithPolygons();
            mhproxy.object_id += "manholeID:" + mh.Id + "; " + "(" + mh.X + ", " + mh.Y + ")" + ";  ";
            mhproxy.polygonsInProxy.Add(mhmesh.bottom.polygon);


            // The top lies at bottom z plus Height, and its corners copy the bottom x and y, so
            // the box is upright even when turned.
            mhmesh.top.manholeCenterZ = mhmesh.bottom.manholeCenterZ + mhmesh.manholeCenterHeight;
            mhmesh.top.pt1 = new PointXYZ();
            mhmesh.top.pt1.x = mhmesh.bottom.pt1.x;
            mhmesh.top.pt1.y = mhmesh.bottom.pt1.y;
            mhmesh.top.pt1.z = mhmesh.top.manholeCenterZ;

            mhmesh.top.pt2 = new PointXYZ();
            mhmesh.top.pt2.x = mhmesh.bottom.pt2.x;
            mhmesh.top.pt2.y = mhmesh.bottom.pt2.y;
            mhmesh.top.pt2.z = mhmesh.top.manholeCenterZ;

            mhmesh.top.pt3 = new PointXYZ();
            mhmesh.top.pt3.x = mhmesh.bottom.pt3.x;
            mhmesh.top.pt3.y = mhmesh.bottom.pt3.y;
            mhmesh.top.pt3.z = mhmesh.top.manholeCenterZ;

            mhmesh.top.pt4 = new PointXYZ();
            mhmesh.top.pt4.x = mhmesh.bottom.pt4.x;
            mhmesh.top.pt4.y = mhmesh.bottom.pt4.y;
            mhmesh.top.pt4.z = mhmesh.top.manholeCenterZ;

            mhmesh.top.polygon = new Polygon();
            mhmesh.top.polygon.points.Add(mhmesh.top.pt1);
            mhmesh.top.polygon.points.Add(mhmesh.top.pt2);
            mhmesh.top.polygon.points.Add(mhmesh.top.pt3);
            mhmesh.top.polygon.points.Add(mhmesh.top.pt4);
            mhproxy.polygonsInProxy.Add(mhmesh.top.polygon);

            // The walls pair corners 1-2, 2-3, 3-4 and 4-1, each written as bottom a, top a, top
            // b, bottom b.
            Polygon connect1 = new Polygon();
            connect1.points.Add(mhmesh.bottom.pt1);
            connect1.points.Add(mhmesh.top.pt1);
            connect1.points.Add(mhmesh.top.pt2);
            connect1.points.Add(mhmesh.bottom.pt2);
            mhproxy.polygonsInProxy.Add(connect1);

            Polygon connect2 = new Polygon();
            connect2.points.Add(mhmesh.bottom.pt2);
            connect2.points.Add(mhmesh.top.pt2);
            connect2.points.Add(mhmesh.top.pt3);
            connect2.points.Add(mhmesh.bottom.pt3);
            mhproxy.polygonsInProxy.Add(connect2);

            Polygon connect3 = new Polygon();
            connect3.points.Add(mhmesh.bottom.pt3);
            connect3.points.Add(mhmesh.top.pt3);
            connect3.points.Add(mhmesh.top.pt4);
            connect3.points.Add(mhmesh.bottom.pt4);
            mhproxy.polygonsInProxy.Add(connect3);

            Polygon connect4 = new Polygon();
            connect4.points.Add(mhmesh.bottom.pt4);
            connect4.points.Add(mhmesh.top.pt4);
            connect4.points.Add(mhmesh.top.pt1);
            connect4.points.Add(mhmesh.bottom.pt1);
            mhproxy.polygonsInProxy.Add(connect4);



            // The top cylinder is centred on the manhole centre, not on the shifted rectangle.
            ManHoleCylindrical_AxisEndPoint centerOfCylinder = new ManHoleCylindrical_AxisEndPoint { };
            centerOfCylinder.manholesX = mhmesh.bottom.manholeCenterX;
            centerOfCylinder.manholesY = mhmesh.bottom.manholeCenterY;
            centerOfCylinder.manholesZ = mhmesh.bottom.manholeCenterZ + mhmesh.manholeCenterHeight;


            double topHoleRadius3 = 0.3; //m
            double topHoleHeight3 = 0.2; //m



            List<Polygon> polyLoopForManHoleCylinderTop = CreatePolyloopsForManHoleCylinder(centerOfCylinder, topHoleHeight3, topHoleRadius3, 24);
            for (int k = 0; k < polyLoopForManHoleCylinderTop.Count; k++)
            {
                mhproxy.polygonsInProxy.Add(polyLoopForManHoleCylinderTop[k]);
            }

            // Six box polygons plus the 26 of the top cylinder give 32 polygons.
            return mhproxy;
        }

        /// <summary>
        /// Wraps a Pipe3d into a proxy: the polygon list is new but holds the same Polygon objects,
        /// and object_id is the pipe's pipes_id. Name, description and property sets are filled in
        /// by the caller.
        /// </summary>
        public BuildingElementProxyWithPolygons CreateBuildingElementProxyForPipe(Pipe3d pipeFromAlreVan)
        {
            List<Polygon> polysInProxy = new List<Polygon>();
            for (int i = 0; i < pipeFromAlreVan.polygons.Count; i++)
            {
                Polygon poly = pipeFromAlreVan.polygons[i];
                polysInProxy.Add(poly);
            }

            BuildingElementProxyWithPolygons proxyOut = new BuildingElementProxyWithPolygons()
            {
                polygonsInProxy = polysInProxy,
                object_id = pipeFromAlreVan.pipes_id
            };

            return proxyOut;
        }
        /// <summary>
        /// Writes one IFC4X1 file: the fixed ids 1 to 21 (application, owner history 5, project 7,
        /// site 8, geometric context 9, centimetre unit 11, placements 12, 13 and 21, building 20),
        /// an optional map conversion, one storey per pipeline with its proxies, and, when
        /// saveSurface is true, one 'Surface' storey holding surfaceWithProxies.proxyOfSurface.
        /// Every id after 21 is the value of allFileLines.Count at the moment it is needed, so no
        /// line may be inserted before lines that are already numbered. resultMessageId is left
        /// unchanged.
        /// </summary>
        public void SaveProxiesOfPipeLineItemsAndSurfacesToIfcForInfraworks(List<PipeLineItemWithProxies> pipeLineItemsWithProxies, SurfaceWithProxies surfaceWithProxies, bool saveSurface, string outIFCfilepath, ref ResultMessageId resultMessageId, CoordinateSystem coorSystem)
        {
            List<string> allFileLines = new List<string>();

            allFileLines.Add("ISO-10303-21;");
            allFileLines.Add("HEADER;");
            allFileLines.Add("FILE_DESCRIPTION (('ViewDefinition[CoordinationView_V2.0]'), '2;1');");
            allFileLines.Add("FILE_NAME ('project.ifc', '2023-01-01T00:00:00', (''), (''), 'AlreVan IFC Writer', 'AlreVan', '');");
            allFileLines.Add("FILE_SCHEMA(('IFC4X1'));");

            allFileLines.Add("ENDSEC;");
            allFileLines.Add("DATA;");

            string comment = "/**Program of user, user's name, user's organization (file owner):**/";
            allFileLines.Add(comment);
            allFileLines.Add("#1=IFCAPPLICATION(#2, 'ifcWriter-v2023.03.20', 'AlreVan', 'AlreVan');");
            allFileLines.Add("#2=IFCORGANIZATION($, 'AlreVan', 'Zenlevia Design', $, $);");
            allFileLines.Add("#3=IFCPERSONANDORGANIZATION(#4, #2, $);");
            allFileLines.Add("#4=IFCPERSON($, 'Zenlevia', 'Zenlevia',$,$,$,$,$);");
            // Named id variables keep the fixed numbers in one place; every reference in the fixed
            // block below must use them.
            int ifcIdOwnerHistory = 5;
            allFileLines.Add($"#{ifcIdOwnerHistory}=IFCOWNERHISTORY(#3, #1, .READWRITE., .NOCHANGE., $, $, $, 1234567890);");

            comment = "/**Aggregating ifcSite (Land/location) into our ifcProject (spacial structure):**/";
            allFileLines.Add(comment);
            int ifcRelAggregates1_9012 = 6;         int ifcProject_23456789012 = 7;         int ifcSite_90123456789012 = 8;
            allFileLines.Add($"#{ifcRelAggregates1_9012}=IFCRELAGGREGATES('ifcRelAggregates1_9012',#{ifcIdOwnerHistory},$,$,#{ifcProject_23456789012},(#{ifcSite_90123456789012}));");
            int ifcGeometricRepresentationContext_related_to_ifcProject_23456789012 = 9;
            int ifcUnitAssignment_related_to_ifcProject_23456789012 = 10;
            allFileLines.Add($"#{ifcProject_23456789012}=IFCPROJECT('ifcProject_23456789012',#{ifcIdOwnerHistory},'AlreVan ifcProject','no name',$,$,$,(#{ifcGeometricRepresentationContext_related_to_ifcProject_23456789012}),#{ifcUnitAssignment_related_to_ifcProject_23456789012});");


            int ifcSIUnitLengthUnit_cm = 11;
            int ifcLocalPlacementOfIfcSite = 12;            int ifcAxis2Placement3D_First = 13;
            int ifcCartesianPointZero = 14;   int ifcDirection_Z_1_0_0 = 15; int ifcDirection_X_1_0_0_ = 16;
            int ifcAxis2Placement3D_Sec = 17;                               int ifcDirection_10 = 18;
            allFileLines.Add($"#{ifcSite_90123456789012}=IFCSITE('ifcSite_90123456789012',#{ifcIdOwnerHistory},'AlreVan ifcSite','?',$,#{ifcLocalPlacementOfIfcSite},$,$,.ELEMENT.,$,$,$,$,$);");
            // Context 9 is three-dimensional with precision 1e-5, its world system is the origin
            // placement 17 and 18 is its true-north direction; every shape representation in the
            // proxy blocks refers to it.
            allFileLines.Add($"#{ifcGeometricRepresentationContext_related_to_ifcProject_23456789012}=IFCGEOMETRICREPRESENTATIONCONTEXT($, 'Model', 3, 1.E-05, #{ifcAxis2Placement3D_Sec}, #{ifcDirection_10});");
            allFileLines.Add($"#{ifcUnitAssignment_related_to_ifcProject_23456789012}=IFCUNITASSIGNMENT((#{ifcSIUnitLengthUnit_cm}));");
            // Lengths are declared in centimetres for the whole file.
            allFileLines.Add($"#{ifcSIUnitLengthUnit_cm}=IFCSIUNIT(*, .LENGTHUNIT., .CENTI., .METRE.);");
            allFileLines.Add($"#{ifcLocalPlacementOfIfcSite}=IFCLOCALPLACEMENT($,#{ifcAxis2Placement3D_First});");
            allFileLines.Add($"#{ifcAxis2Placement3D_First}=IFCAXIS2PLACEMENT3D(#{ifcCartesianPointZero}, #{ifcDirection_Z_1_0_0}, #{ifcDirection_X_1_0_0_});");
            allFileLines.Add($"#{ifcCartesianPointZero}=IFCCARTESIANPOINT((0., 0., 0.));");
            allFileLines.Add($"#{ifcDirection_Z_1_0_0}=IFCDIRECTION((0., 0., 1.));");
            allFileLines.Add($"#{ifcDirection_X_1_0_0_}=IFCDIRECTION((1., 0., 0.));");
            allFileLines.Add($"#{ifcAxis2Placement3D_Sec}=IFCAXIS2PLACEMENT3D(#{ifcCartesianPointZero},$,$);");
            allFileLines.Add($"#{ifcDirection_10}=IFCDIRECTION((1., 0.));");

            comment = "/**Aggregating ifcBuilding into ifcSite (Land/location):**/";
            allFileLines.Add(comment);
            int ifcRelAggregates2_9012 = 19;        int ifcBuilding_3456789012 = 20;
            allFileLines.Add($"#{ifcRelAggregates2_9012}=IFCRELAGGREGATES('ifcRelAggregates2_9012',#{ifcIdOwnerHistory},$,$,#{ifcSite_90123456789012},(#{ifcBuilding_3456789012}));");
            int ifcIdOwnerHistory_LocalPlacement_for_IfcSite = 21;
            allFileLines.Add($"#{ifcBuilding_3456789012}=IFCBUILDING('ifcBuilding_3456789012',#{ifcIdOwnerHistory},'AlreVan ifcBuilding','?',$,#{ifcIdOwnerHistory_LocalPlacement_for_IfcSite},$,$,.ELEMENT.,$,$,$);");
            // The building placement is relative to the site placement 12 with the identity axes
            // 13.
            allFileLines.Add($"#{ifcIdOwnerHistory_LocalPlacement_for_IfcSite}=IFCLOCALPLACEMENT(#{ifcLocalPlacementOfIfcSite},#{ifcAxis2Placement3D_First});");


            // IFCPROJECTEDCRS and IFCMAPCONVERSION belong to the IFC4 schemas, and only this
            // writer, which declares IFC4X1, emits them. Their ids are the current line count, 31
            // and 32 right after the fixed block.
            if (coorSystem == CoordinateSystem.XY_CM)
            { // (without coordinate system - only XY axis your data in cm.)
                int ifcProjectedCRS = allFileLines.Count;
                allFileLines.Add($"#{ifcProjectedCRS}= IFCPROJECTEDCRS('EPSG:0','EPSG:0','Arbitrary X-Y Coordinates (Centimeters)',$,$,$,$);");

                int ifcMapConversion = allFileLines.Count;
                allFileLines.Add($"#{ifcMapConversion}= IFCMAPCONVERSION(#{ifcGeometricRepresentationContext_related_to_ifcProject_23456789012},#{ifcProjectedCRS},0.,0.,0.,0.,0.,0.);");
              }
            else if (coorSystem == CoordinateSystem.IsraeliGrid)
              {
                int ifcProjectedCRS = allFileLines.Count;   
                allFileLines.Add($"#{ifcProjectedCRS}= IFCPROJECTEDCRS('EPSG:2039','EPSG:2039','Israel 1993 / Israeli TM Grid',$,$,$,$);");

                int ifcMapConversion = allFileLines.Count;   
                // The eastings and northings are fixed constants, the same for every export, and
                // do not depend on the data.
                allFileLines.Add($"#{ifcMapConversion}= IFCMAPCONVERSION(#{ifcGeometricRepresentationContext_related_to_ifcProject_23456789012},#{ifcProjectedCRS},192069.,585197.,0.,0.,0.,0.);");
            }


            // pipelines and manholes
            for (int i = 0; i < pipeLineItemsWithProxies.Count; i++)
            {
                // some manholes may have lower bottomLevel with same X and Y => difference in Z => proxyes are overlayed.
                List<BuildingElementProxyWithPolygons> proxiesForConsole = new List<BuildingElementProxyWithPolygons>();

                PipeLineItemWithProxies pipeLineItemWithProxies = pipeLineItemsWithProxies[i];

                comment = "/**Aggregating ifcBuildingStorey (ground-floor) into ifcBuilding:**/";
                allFileLines.Add(comment);
                
                // The counter is bumped before each GlobalId, so the 'RlAg', 'Pipe' and 'RCSS'
                // names never repeat within the process.
                lastTickForIfcGUID++;
                // Three consecutive ids for aggregation, storey and storey placement, followed by
                // exactly three lines, so the line count and the ids stay in step. With a map
                // conversion written, the first pipeline gets 34, 35 and 36; without one, 32, 33
                // and 34.
                int ifcRelAggregates3_8989 = allFileLines.Count;
                int ifcBuildingStorey_8989 = ifcRelAggregates3_8989 + 1;
                int ifcIdOwnerHistory_LocalPlacement_for_IfcBuildingStorey_8989 = ifcBuildingStorey_8989 + 1;
                
                allFileLines.Add($"#{ifcRelAggregates3_8989}=IFCRELAGGREGATES('RlAg{lastTickForIfcGUID}',#{ifcIdOwnerHistory},$,$,#{ifcBuilding_3456789012},(#{ifcBuildingStorey_8989}));");
               
                lastTickForIfcGUID++;
                // The pipeline name goes through StepString so a quote in it stays inside the
                // label; the storey elevation is 0.
                allFileLines.Add($"#{ifcBuildingStorey_8989}=IFCBUILDINGSTOREY('Pipe{lastTickForIfcGUID}',#{ifcIdOwnerHistory},'Pipeline {StepString(pipeLineItemWithProxies.PipeLineItemName)}','Pipeline - {pipeLineItemWithProxies.PipeLineType}',$,#{ifcIdOwnerHistory_LocalPlacement_for_IfcBuildingStorey_8989},$,$,.ELEMENT.,0.);");
                allFileLines.Add($"#{ifcIdOwnerHistory_LocalPlacement_for_IfcBuildingStorey_8989}=IFCLOCALPLACEMENT(#{ifcIdOwnerHistory_LocalPlacement_for_IfcSite},#{ifcAxis2Placement3D_First});");

                comment = "/**Aggregating building-element-proxies (pipes, manholes etc) into ground-floor:**/";
                allFileLines.Add(comment);
                for (int j = 0; j < pipeLineItemWithProxies.proxiesOfPipeLineItem.Count; j++)
                {
                    BuildingElementProxyWithPolygons buildingElementProxy = pipeLineItemWithProxies.proxiesOfPipeLineItem[j];
                    // allFileLines.Count is the first free id for this proxy's block. Its lines
                    // are appended right after, then a blank line that stands in the count for the
                    // reserved but unwritten containment id, so the next block starts past every
                    // id this one used.
                    BuildingElementProxyWithPolygons proxyOut = CreateBuildingElementProxyForGroundFloorForInfraworks(buildingElementProxy, allFileLines.Count, ifcBuildingStorey_8989, ifcIdOwnerHistory_LocalPlacement_for_IfcBuildingStorey_8989, ifcIdOwnerHistory, ifcAxis2Placement3D_First, ifcGeometricRepresentationContext_related_to_ifcProject_23456789012);

                    for (int k = 0; k < proxyOut.stringsForIfc.Count; k++)
                    {
                        allFileLines.Add(proxyOut.stringsForIfc[k]);
                    }
                    allFileLines.Add("");

                    // Only idBuildingElementProxy is needed later, for the storey's containment
                    // list.
                    proxiesForConsole.Add(proxyOut);
                }

                // we need string with ALL building-element-proxy
                // we need convert from List to string, separated by comma:
                int ifcRelContainedInSpatialStructure_8988 = allFileLines.Count;
                lastTickForIfcGUID++;
                string ifcRelContainedInSpatialStructure_8988_1 = $"#{ifcRelContainedInSpatialStructure_8988}= IFCRELCONTAINEDINSPATIALSTRUCTURE('RCSS{lastTickForIfcGUID}',#{ifcIdOwnerHistory},$,$,(";
                // One IFCRELCONTAINEDINSPATIALSTRUCTURE lists all proxies of the storey, separated
                // by commas: three proxies with ids 41, 60 and 85 give (#41,#60,#85), and a
                // pipeline with no proxies gives ().
                int count = proxiesForConsole.Count - 1;
                for (int k = 0; k < proxiesForConsole.Count; k++)
                {
                    ifcRelContainedInSpatialStructure_8988_1 += $"#{proxiesForConsole[k].idBuildingElementProxy}";
                    if (k != count)
                    {
                        ifcRelContainedInSpatialStructure_8988_1 += ",";
                    }
                }
                ifcRelContainedInSpatialStructure_8988_1 += $"),#{ifcBuildingStorey_8989});";
                allFileLines.Add(ifcRelContainedInSpatialStructure_8988_1);
            }

            // surface
            if (saveSurface)
            {
                // Same storey, proxy and containment pattern as for a pipeline, but for the single
                // surface proxy and under the name 'Surface'.
                comment = "/**Save Surfaces to IFC:**/";
                allFileLines.Add(comment);
                List<BuildingElementProxyWithPolygons> buildingElementProxiesForConsole = new List<BuildingElementProxyWithPolygons>();

                BuildingElementProxyWithPolygons buildingElementProxyForSurface = surfaceWithProxies.proxyOfSurface;



                comment = "/**Aggregating ifcBuildingStorey (ground-floor) into ifcBuilding:**/";
                allFileLines.Add(comment);
                
                lastTickForIfcGUID++;
                int ifcRelAggregates3_8989 = allFileLines.Count;
                int ifcBuildingStorey_8989 = ifcRelAggregates3_8989 + 1;
                int ifcIdOwnerHistory_LocalPlacement_for_IfcBuildingStorey_8989 = ifcBuildingStorey_8989 + 1;
                
                lastTickForIfcGUID++;
                allFileLines.Add($"#{ifcRelAggregates3_8989}=IFCRELAGGREGATES('RlAg{lastTickForIfcGUID}',#{ifcIdOwnerHistory},$,$,#{ifcBuilding_3456789012},(#{ifcBuildingStorey_8989}));");
                
                lastTickForIfcGUID++;
                allFileLines.Add($"#{ifcBuildingStorey_8989}=IFCBUILDINGSTOREY('Srfc{lastTickForIfcGUID}',#{ifcIdOwnerHistory},'Surface','Surface',$,#{ifcIdOwnerHistory_LocalPlacement_for_IfcBuildingStorey_8989},$,$,.ELEMENT.,0.);");
                allFileLines.Add($"#{ifcIdOwnerHistory_LocalPlacement_for_IfcBuildingStorey_8989}=IFCLOCALPLACEMENT(#{ifcIdOwnerHistory_LocalPlacement_for_IfcSite},#{ifcAxis2Placement3D_First});");

                comment = "/**Aggregating building-element-proxy (surface/triangles etc) into ground-floor:**/";
                allFileLines.Add(comment);

                // The surface block follows the same id rules as the pipeline proxies, starting at
                // the current line count.
                BuildingElementProxyWithPolygons proxyOut = CreateBuildingElementProxyForGroundFloorForInfraworks(buildingElementProxyForSurface, allFileLines.Count, ifcBuildingStorey_8989, ifcIdOwnerHistory_LocalPlacement_for_IfcBuildingStorey_8989, ifcIdOwnerHistory, ifcAxis2Placement3D_First, ifcGeometricRepresentationContext_related_to_ifcProject_23456789012);
                for (int k = 0; k < proxyOut.stringsForIfc.Count; k++)
                {
                    allFileLines.Add(proxyOut.stringsForIfc[k]);
                }
                allFileLines.Add("");

                buildingElementProxiesForConsole.Add(proxyOut);

                // we need string with ALL building-element-proxy
                // we need convert from List to string, separated by comma:
                int ifcRelContainedInSpatialStructure_8988 = allFileLines.Count;
                lastTickForIfcGUID++;
                string ifcRelContainedInSpatialStructure_8988_1 = $"#{ifcRelContainedInSpatialStructure_8988}= IFCRELCONTAINEDINSPATIALSTRUCTURE('RCSS{lastTickForIfcGUID}',#{ifcIdOwnerHistory},$,$,(";
                int count = buildingElementProxiesForConsole.Count - 1;
                for (int k = 0; k < buildingElementProxiesForConsole.Count; k++)
                {
                    ifcRelContainedInSpatialStructure_8988_1 += $"#{buildingElementProxiesForConsole[k].idBuildingElementProxy}";
                    if (k != count)
                    {
                        ifcRelContainedInSpatialStructure_8988_1 += ",";
                    }
                }
                ifcRelContainedInSpatialStructure_8988_1 += $"),#{ifcBuildingStorey_8989});";
                allFileLines.Add(ifcRelContainedInSpatialStructure_8988_1);
            }

            allFileLines.Add("ENDSEC;");
            string eof = "END-ISO-10303-21;";
            allFileLines.Add(eof);

            // Overwrites outIFCfilepath if the file already exists.
            File.WriteAllLines(outIFCfilepath, allFileLines);
        }
        /// <summary>
        /// Same layout as SaveProxiesOfPipeLineItemsAndSurfacesToIfcForInfraworks but with schema
        /// IFC2X3, literal ids in the fixed block, no map conversion, and
        /// CreateBuildingElementProxyForGroundFloor, which hard-codes ids 5, 9 and 13. It writes to
        /// outIFCfilepath and leaves resultMessageId unchanged.
        /// </summary>
        public void SavesProxiesOfPipeLineItemsAndSurfacesToIfc(List<PipeLineItemWithProxies> pipeLineItemsWithProxies, SurfaceWithProxies surfaceWithProxies, bool saveSurface, string outIFCfilepath, ref ResultMessageId resultMessageId)
        {
            List<string> allFileLines = new List<string>();

            allFileLines.Add("ISO-10303-21;");
            allFileLines.Add("HEADER;");
            allFileLines.Add("FILE_DESCRIPTION (('ViewDefinition[CoordinationView_V2.0]'), '2;1');");
            allFileLines.Add("FILE_NAME ('project.ifc', '2023-01-01T00:00:00', (''), (''), 'AlreVan IFC Writer', 'AlreVan', '');");
            allFileLines.Add("FILE_SCHEMA(('IFC2X3'));");
            allFileLines.Add("ENDSEC;");
            allFileLines.Add("DATA;");


            string comment = "/**Program of user, user's name, user's organization (file owner):**/";
            allFileLines.Add(comment);
            allFileLines.Add("#1=IFCAPPLICATION(#2,'ifcWriter-v2023.03.20','AlreVan','AlreVan');");
            allFileLines.Add("#2=IFCORGANIZATION($,'AlreVan','Zenlevia Design',$,$);");
            allFileLines.Add("#3=IFCPERSONANDORGANIZATION(#4,#2,$);");
            allFileLines.Add("#4=IFCPERSON($,'Zenlevia','Zenlevia',$,$,$,$,$);");
            allFileLines.Add("#5=IFCOWNERHISTORY(#3,#1,.READWRITE.,.NOCHANGE.,$,$,$,1234567890);");
            comment = "/**Aggregating ifcSite (Land/location) into our ifcProject (spacial structure):**/";
            allFileLines.Add(comment);
            // Literal ids: the proxy blocks below rely on owner history 5, context 9, axes 13,
            // building 20 and building placement 21 staying at these numbers.
            allFileLines.Add("#6=IFCRELAGGREGATES('ifcRelAggregates1_9012',#5,$,$,#7,(#8));");
            allFileLines.Add("#7=IFCPROJECT('ifcProject_23456789012',#5,'AlreVan ifcProject','no name',$,$,$,(#9),#10);");
            allFileLines.Add("#8=IFCSITE('ifcSite_90123456789012',#5,'AlreVan ifcSite','?',$,#12,$,$,.ELEMENT.,$,$,$,$,$);");
            allFileLines.Add("#9=IFCGEOMETRICREPRESENTATIONCONTEXT($,'Model',3,1.E-05,#17,#18);");
            allFileLines.Add("#10=IFCUNITASSIGNMENT((#11));");
            allFileLines.Add("#11=IFCSIUNIT(*,.LENGTHUNIT.,.CENTI.,.METRE.);");
            allFileLines.Add("#12=IFCLOCALPLACEMENT($,#13);");
            allFileLines.Add("#13=IFCAXIS2PLACEMENT3D(#14,#15,#16);");
            allFileLines.Add("#14=IFCCARTESIANPOINT((0.,0.,0.));");
            allFileLines.Add("#15=IFCDIRECTION((0.,0.,1.));");
            allFileLines.Add("#16=IFCDIRECTION((1.,0.,0.));");
            allFileLines.Add("#17=IFCAXIS2PLACEMENT3D(#14,$,$);");
            allFileLines.Add("#18=IFCDIRECTION((1.,0.));");
            comment = "/**Aggregating ifcBuilding into ifcSite (Land/location):**/";
            allFileLines.Add(comment);
            allFileLines.Add("#19=IFCRELAGGREGATES('ifcRelAggregates2_9012',#5,$,$,#8,(#20));");
            allFileLines.Add("#20=IFCBUILDING('ifcBuilding_3456789012',#5,'AlreVan ifcBuilding','?',$,#21,$,$,.ELEMENT.,$,$,$);");
            allFileLines.Add("#21=IFCLOCALPLACEMENT(#12,#13);");



            // pipelines and manholes
            for (int i = 0; i < pipeLineItemsWithProxies.Count; i++)
            {
                // Some manholes may have lower bottomLevel with same X and Y => difference in Z => proxyes are overlayed.
                List<BuildingElementProxyWithPolygons> proxiesForConsole = new List<BuildingElementProxyWithPolygons>();

                PipeLineItemWithProxies pipeLineItemWithProxies = pipeLineItemsWithProxies[i];

                comment = "/**Aggregating ifcBuildingStorey (ground-floor) into ifcBuilding:**/";
                allFileLines.Add(comment);
                
                lastTickForIfcGUID++;
                // Ids come from the line count as in the IFC4X1 writer: 31 lines precede, the
                // comment makes the count 32, so the first pipeline uses 32, 33 and 34.
                int ifcRelAggregates3_8989 = allFileLines.Count;
                int ifcBuildingStorey_8989 = ifcRelAggregates3_8989 + 1;
                int ifcLocalPlacement_21_1 = ifcBuildingStorey_8989 + 1;
                
                allFileLines.Add($"#{ifcRelAggregates3_8989}=IFCRELAGGREGATES('RlAg{lastTickForIfcGUID}',#5,$,$,#20,(#{ifcBuildingStorey_8989}));");
                
                lastTickForIfcGUID++;
                allFileLines.Add($"#{ifcBuildingStorey_8989}=IFCBUILDINGSTOREY('Pipe{lastTickForIfcGUID}',#5,'Pipeline {StepString(pipeLineItemWithProxies.PipeLineItemName)}','Pipeline - {pipeLineItemWithProxies.PipeLineType}',$,#{ifcLocalPlacement_21_1},$,$,.ELEMENT.,0.);");
                // The storey placement hangs under the building placement 21 with the identity
                // axes 13.
                allFileLines.Add($"#{ifcLocalPlacement_21_1}=IFCLOCALPLACEMENT(#21,#13);");



                comment = "/**Aggregating building-element-proxies (pipes, manholes etc) into ground-floor:**/";
                allFileLines.Add(comment);
                for (int j = 0; j < pipeLineItemWithProxies.proxiesOfPipeLineItem.Count; j++)
                {
                    BuildingElementProxyWithPolygons buildingElementProxy = pipeLineItemWithProxies.proxiesOfPipeLineItem[j];
                    // The proxy block starts at the current line count and is followed by a blank
                    // line that keeps the count ahead of the reserved containment id.
                    BuildingElementProxyWithPolygons proxyOut = CreateBuildingElementProxyForGroundFloor(buildingElementProxy, allFileLines.Count, ifcBuildingStorey_8989, ifcLocalPlacement_21_1);

                    for (int k = 0; k < proxyOut.stringsForIfc.Count; k++)
                    {
                        allFileLines.Add(proxyOut.stringsForIfc[k]);
                    }
                    allFileLines.Add("");

                    proxiesForConsole.Add(proxyOut);
                }

                // we need string with ALL building-element-proxy
                // we need convert from List to string, separated by comma:
                int ifcRelContainedInSpatialStructure_8988 = allFileLines.Count;
                lastTickForIfcGUID++;
                string ifcRelContainedInSpatialStructure_8988_1 = $"#{ifcRelContainedInSpatialStructure_8988}= IFCRELCONTAINEDINSPATIALSTRUCTURE('RCSS{lastTickForIfcGUID}',#5,$,$,(";
                int count = proxiesForConsole.Count - 1;
                for (int k = 0; k < proxiesForConsole.Count; k++)
                {
                    ifcRelContainedInSpatialStructure_8988_1 += $"#{proxiesForConsole[k].idBuildingElementProxy}";
                    if (k != count)
                    {
                        ifcRelContainedInSpatialStructure_8988_1 += ",";
                    }
                }
                ifcRelContainedInSpatialStructure_8988_1 += $"),#{ifcBuildingStorey_8989});";
                allFileLines.Add(ifcRelContainedInSpatialStructure_8988_1);
            }

            // surface
            if (saveSurface)
            {
                comment = "/**Save Surfaces to IFC:**/";
                allFileLines.Add(comment);
                List<BuildingElementProxyWithPolygons> buildingElementProxiesForConsole = new List<BuildingElementProxyWithPolygons>();

                BuildingElementProxyWithPolygons buildingElementProxyForSurface = surfaceWithProxies.proxyOfSurface;

                comment = "/**Aggregating ifcBuildingStorey (ground-floor) into ifcBuilding:**/";
                allFileLines.Add(comment);
                lastTickForIfcGUID++;
                int ifcRelAggregates3_8989 = allFileLines.Count;
                int ifcBuildingStorey_8989 = ifcRelAggregates3_8989 + 1;
                int ifcLocalPlacement_21_1 = ifcBuildingStorey_8989 + 1;
                allFileLines.Add($"#{ifcRelAggregates3_8989}=IFCRELAGGREGATES('RlAg{lastTickForIfcGUID}',#5,$,$,#20,(#{ifcBuildingStorey_8989}));");
                
                lastTickForIfcGUID++;
                allFileLines.Add($"#{ifcBuildingStorey_8989}=IFCBUILDINGSTOREY('Srfc{lastTickForIfcGUID}',#5,'Surface','Surface',$,#{ifcLocalPlacement_21_1},$,$,.ELEMENT.,0.);");
                allFileLines.Add($"#{ifcLocalPlacement_21_1}=IFCLOCALPLACEMENT(#21,#13);");

                comment = "/**Aggregating building-element-proxy (surface/triangles etc) into ground-floor:**/";
                allFileLines.Add(comment);


                BuildingElementProxyWithPolygons proxyOut = CreateBuildingElementProxyForGroundFloor(buildingElementProxyForSurface, allFileLines.Count, ifcBuildingStorey_8989, ifcLocalPlacement_21_1);
                for (int k = 0; k < proxyOut.stringsForIfc.Count; k++)
                {
                    allFileLines.Add(proxyOut.stringsForIfc[k]);
                }
                allFileLines.Add("");

                buildingElementProxiesForConsole.Add(proxyOut);

                // we need string with ALL building-element-proxy
                // we need convert from List to string, separated by comma:
                int ifcRelContainedInSpatialStructure_8988 = allFileLines.Count;
                lastTickForIfcGUID++;
                string ifcRelContainedInSpatialStructure_8988_1 = $"#{ifcRelContainedInSpatialStructure_8988}= IFCRELCONTAINEDINSPATIALSTRUCTURE('RCSS{lastTickForIfcGUID}',#5,$,$,(";
                int count = buildingElementProxiesForConsole.Count - 1;
                for (int k = 0; k < buildingElementProxiesForConsole.Count; k++)
                {
                    ifcRelContainedInSpatialStructure_8988_1 += $"#{buildingElementProxiesForConsole[k].idBuildingElementProxy}";
                    if (k != count)
                    {
                        ifcRelContainedInSpatialStructure_8988_1 += ",";
                    }
                }
                ifcRelContainedInSpatialStructure_8988_1 += $"),#{ifcBuildingStorey_8989});";
                allFileLines.Add(ifcRelContainedInSpatialStructure_8988_1);
            }

            allFileLines.Add("ENDSEC;");
            string eof = "END-ISO-10303-21;";
            allFileLines.Add(eof);

            // Overwrites outIFCfilepath if the file already exists.
            File.WriteAllLines(outIFCfilepath, allFileLines);
        }
        /// <summary>
        /// Turns the local offset (side1, side2) by azimut radians counter-clockwise and adds it to
        /// the centre, keeping the bottom z. Example: azimut 0 gives (cx + side1, cy + side2), and
        /// azimut π/2 gives (cx - side2, cy + side1).
        /// </summary>
        public PointXYZ Transformate(ManHole3d.Bottom bottomCoordinate, double side1, double side2, double azimut)
        {
            PointXYZ pt = new PointXYZ();
            try
            {
                pt.x = bottomCoordinate.manholeCenterX + side1 * Math.Cos(azimut) - side2 * Math.Sin(azimut);
                pt.y = bottomCoordinate.manholeCenterY + side1 * Math.Sin(azimut) + side2 * Math.Cos(azimut);
                pt.z = bottomCoordinate.manholeCenterZ;

                return pt;
            }
            catch { return pt; }
        }
        /// <summary>
        /// Pipelines-only IFC2X3 writer with the fixed block and one storey per pipeline; it takes
        /// no path but builds one from the local time and then opens the file with the shell's
        /// default handler.
        /// </summary>
        public void SaveProxiesToIfc(List<PipeLineItemWithProxies> pipeLineItemsWithProxies)
        {
            List<string> allFileLines = new List<string>();

            allFileLines.Add("ISO-10303-21;");
            allFileLines.Add("HEADER;");
            allFileLines.Add("FILE_DESCRIPTION (('ViewDefinition[CoordinationView_V2.0]'), '2;1');");
            allFileLines.Add("FILE_NAME ('C:\\\\IFC\\\\default.ifc', '2023-01-01T00:00:00', (''), (''), 'AlreVan IFC Writer', 'AlreVan', '');");

            // for import to Infraworks 
            allFileLines.Add("FILE_SCHEMA(('IFC2X3'));");

            allFileLines.Add("ENDSEC;");
            allFileLines.Add("DATA;");

            string comment = "/**Program of user, user's name, user's organization (file owner):**/";
            allFileLines.Add(comment);
            allFileLines.Add("#1=IFCAPPLICATION(#2,'ifcWriter-v2023.02.13','AlreVan','AlreVan');");
            allFileLines.Add("#2=IFCORGANIZATION($,'AlreVan','Zenlevia Design',$,$);");
            allFileLines.Add("#3=IFCPERSONANDORGANIZATION(#4,#2,$);");
            allFileLines.Add("#4=IFCPERSON($,'Zenlevia','Zenlevia',$,$,$,$,$);");
            allFileLines.Add("#5=IFCOWNERHISTORY(#3,#1,.READWRITE.,.NOCHANGE.,$,$,$,1234567890);");

            comment = "/**Aggregating ifcSite (Land/location) into our ifcProject (spacial structure):**/";
            allFileLines.Add(comment);
            allFileLines.Add("#6=IFCRELAGGREGATES('ifcRelAggregates1_9012',#5,$,$,#7,(#8));");
            allFileLines.Add("#7=IFCPROJECT('ifcProject_23456789012',#5,'AlreVan ifcProject','no name',$,$,$,(#9),#10);");
            allFileLines.Add("#8=IFCSITE('ifcSite_90123456789012',#5,'AlreVan ifcSite','?',$,#12,$,$,.ELEMENT.,$,$,$,$,$);");
            allFileLines.Add("#9=IFCGEOMETRICREPRESENTATIONCONTEXT($,'Model',3,1.E-05,#17,#18);");
            allFileLines.Add("#10=IFCUNITASSIGNMENT((#11));");
            allFileLines.Add("#11=IFCSIUNIT(*,.LENGTHUNIT.,.CENTI.,.METRE.);");
            allFileLines.Add("#12=IFCLOCALPLACEMENT($,#13);");
            allFileLines.Add("#13=IFCAXIS2PLACEMENT3D(#14,#15,#16);");
            allFileLines.Add("#14=IFCCARTESIANPOINT((0.,0.,0.));");
            allFileLines.Add("#15=IFCDIRECTION((0.,0.,1.));");
            allFileLines.Add("#16=IFCDIRECTION((1.,0.,0.));");
            allFileLines.Add("#17=IFCAXIS2PLACEMENT3D(#14,$,$);");
            allFileLines.Add("#18=IFCDIRECTION((1.,0.));");
            comment = "/**Aggregating ifcBuilding into ifcSite (Land/location):**/";
            allFileLines.Add(comment);
            allFileLines.Add("#19=IFCRELAGGREGATES('ifcRelAggregates2_9012',#5,$,$,#8,(#20));");
            allFileLines.Add("#20=IFCBUILDING('ifcBuilding_3456789012',#5,'AlreVan ifcBuilding','?',$,#21,$,$,.ELEMENT.,$,$,$);");
            allFileLines.Add("#21=IFCLOCALPLACEMENT(#12,#13);");



            // pipelines and manholes
            for (int i = 0; i < pipeLineItemsWithProxies.Count; i++)
            {
                // Some manholes may have lower bottomLevel with same X and Y => difference in Z => proxyes are overlayed.
                List<BuildingElementProxyWithPolygons> proxiesForConsole = new List<BuildingElementProxyWithPolygons>();

                PipeLineItemWithProxies pipeLineItemWithProxies = pipeLineItemsWithProxies[i];

                comment = "/**Aggregating ifcBuildingStorey (ground-floor) into ifcBuilding:**/";
                allFileLines.Add(comment);
                
                lastTickForIfcGUID++;
                int ifcRelAggregates3_8989 = allFileLines.Count;
                int ifcBuildingStorey_8989 = ifcRelAggregates3_8989 + 1;
                int ifcLocalPlacement_21_1 = ifcBuildingStorey_8989 + 1;
                
                allFileLines.Add($"#{ifcRelAggregates3_8989}=IFCRELAGGREGATES('RlAg{lastTickForIfcGUID}',#5,$,$,#20,(#{ifcBuildingStorey_8989}));");
                
                lastTickForIfcGUID++;
                allFileLines.Add($"#{ifcBuildingStorey_8989}=IFCBUILDINGSTOREY('Pipe{lastTickForIfcGUID}',#5,'Pipeline {StepString(pipeLineItemWithProxies.PipeLineItemName)}','Pipeline - {pipeLineItemWithProxies.PipeLineType}',$,#{ifcLocalPlacement_21_1},$,$,.ELEMENT.,0.);");
                allFileLines.Add($"#{ifcLocalPlacement_21_1}=IFCLOCALPLACEMENT(#21,#13);");



                comment = "/**Aggregating building-element-proxies (pipes, manholes etc) into ground-floor:**/";
                allFileLines.Add(comment);
                for (int j = 0; j < pipeLineItemWithProxies.proxiesOfPipeLineItem.Count; j++)
                {
                    BuildingElementProxyWithPolygons buildingElementProxy = pipeLineItemWithProxies.proxiesOfPipeLineItem[j];
                    BuildingElementProxyWithPolygons proxyOut = CreateBuildingElementProxyForGroundFloor(buildingElementProxy, allFileLines.Count, ifcBuildingStorey_8989, ifcLocalPlacement_21_1);

                    for (int k = 0; k < proxyOut.stringsForIfc.Count; k++)
                    {
                        allFileLines.Add(proxyOut.stringsForIfc[k]);
                    }
                    allFileLines.Add("");

                    proxiesForConsole.Add(proxyOut);
                }

                // we need string with ALL building-element-proxy
                // we need convert from List to string, separated by comma:
                int ifcRelContainedInSpatialStructure_8988 = allFileLines.Count;
                lastTickForIfcGUID++;
                string ifcRelContainedInSpatialStructure_8988_1 = $"#{ifcRelContainedInSpatialStructure_8988}= IFCRELCONTAINEDINSPATIALSTRUCTURE('RCSS{lastTickForIfcGUID}',#5,$,$,(";
                int count = proxiesForConsole.Count - 1;
                for (int k = 0; k < proxiesForConsole.Count; k++)
                {
                    ifcRelContainedInSpatialStructure_8988_1 += $"#{proxiesForConsole[k].idBuildingElementProxy}";
                    if (k != count)
                    {
                        ifcRelContainedInSpatialStructure_8988_1 += ",";
                    }
                }
                ifcRelContainedInSpatialStructure_8988_1 += $"),#{ifcBuildingStorey_8989});";
                allFileLines.Add(ifcRelContainedInSpatialStructure_8988_1);

            }

            allFileLines.Add("ENDSEC;");
            string eof = "END-ISO-10303-21;";
            allFileLines.Add(eof);

            // The path parts are not zero-padded, so 9:05:03.007 becomes '9-5-3_7'. The folder
            // must exist, or WriteAllLines throws DirectoryNotFoundException.
            string filepath = $@"C:\Temp\AlreVan-{DateTime.Now.Year}-{DateTime.Now.Month}-{DateTime.Now.Day}_{DateTime.Now.Hour}-{DateTime.Now.Minute}-{DateTime.Now.Second}_{DateTime.Now.Millisecond}.ifc";
            File.WriteAllLines(filepath, allFileLines);
            // With UseShellExecute the file opens in whatever program the system associates with
            // .ifc, and the method returns without waiting for it.
            Process.Start(new ProcessStartInfo(@filepath)
            {
                UseShellExecute = true
            });
        }
        /// <summary>
        /// Surface-only IFC2X3 writer: the same fixed block, one 'Surface' storey with a single
        /// proxy, a time-based path and a shell launch as in SaveProxiesToIfc.
        /// </summary>
        public void SaveSurfaceTrianglesProxyToIfc(SurfaceWithProxies surfaceWithProxies)
        {
            List<string> allFileLines = new List<string>();

            allFileLines.Add("ISO-10303-21;");
            allFileLines.Add("HEADER;");
            allFileLines.Add("FILE_DESCRIPTION (('ViewDefinition[CoordinationView_V2.0]'), '2;1');");
            allFileLines.Add("FILE_NAME ('C:\\\\IFC\\\\default.ifc', '2023-01-01T00:00:00', (''), (''), 'AlreVan IFC Writer', 'AlreVan', '');");
            allFileLines.Add("FILE_SCHEMA(('IFC2X3'));");
            allFileLines.Add("ENDSEC;");
            allFileLines.Add("DATA;");


            string comment = "/**Program of user, user's name, user's organization (file owner):**/";
            allFileLines.Add(comment);
            allFileLines.Add("#1=IFCAPPLICATION(#2,'ifcWriter-v2023.02.13','AlreVan','AlreVan');");
            allFileLines.Add("#2=IFCORGANIZATION($,'AlreVan','Zenlevia Design',$,$);");
            allFileLines.Add("#3=IFCPERSONANDORGANIZATION(#4,#2,$);");
            allFileLines.Add("#4=IFCPERSON($,'Zenlevia','Zenlevia',$,$,$,$,$);");
            allFileLines.Add("#5=IFCOWNERHISTORY(#3,#1,.READWRITE.,.NOCHANGE.,$,$,$,1234567890);");
            comment = "/**Aggregating ifcSite (Land/location) into our ifcProject (spacial structure):**/";
            allFileLines.Add(comment);
            allFileLines.Add("#6=IFCRELAGGREGATES('ifcRelAggregates1_9012',#5,$,$,#7,(#8));");
            allFileLines.Add("#7=IFCPROJECT('ifcProject_23456789012',#5,'AlreVan ifcProject','no name',$,$,$,(#9),#10);");
            allFileLines.Add("#8=IFCSITE('ifcSite_90123456789012',#5,'AlreVan ifcSite','?',$,#12,$,$,.ELEMENT.,$,$,$,$,$);");
            allFileLines.Add("#9=IFCGEOMETRICREPRESENTATIONCONTEXT($,'Model',3,1.E-05,#17,#18);");
            allFileLines.Add("#10=IFCUNITASSIGNMENT((#11));");
            allFileLines.Add("#11=IFCSIUNIT(*,.LENGTHUNIT.,.CENTI.,.METRE.);");
            allFileLines.Add("#12=IFCLOCALPLACEMENT($,#13);");
            allFileLines.Add("#13=IFCAXIS2PLACEMENT3D(#14,#15,#16);");
            allFileLines.Add("#14=IFCCARTESIANPOINT((0.,0.,0.));");
            allFileLines.Add("#15=IFCDIRECTION((0.,0.,1.));");
            allFileLines.Add("#16=IFCDIRECTION((1.,0.,0.));");
            allFileLines.Add("#17=IFCAXIS2PLACEMENT3D(#14,$,$);");
            allFileLines.Add("#18=IFCDIRECTION((1.,0.));");
            comment = "/**Aggregating ifcBuilding into ifcSite (Land/location):**/";
            allFileLines.Add(comment);
            allFileLines.Add("#19=IFCRELAGGREGATES('ifcRelAggregates2_9012',#5,$,$,#8,(#20));");
            allFileLines.Add("#20=IFCBUILDING('ifcBuilding_3456789012',#5,'AlreVan ifcBuilding','?',$,#21,$,$,.ELEMENT.,$,$,$);");
            allFileLines.Add("#21=IFCLOCALPLACEMENT(#12,#13);");



            // surface
            List<BuildingElementProxyWithPolygons> buildingElementProxiesForConsole = new List<BuildingElementProxyWithPolygons>();

            BuildingElementProxyWithPolygons buildingElementProxyForSurface = surfaceWithProxies.proxyOfSurface;

            comment = "/**Aggregating ifcBuildingStorey (ground-floor) into ifcBuilding:**/";
            allFileLines.Add(comment);
             
            lastTickForIfcGUID++;
            int ifcRelAggregates3_8989 = allFileLines.Count;
            int ifcBuildingStorey_8989 = ifcRelAggregates3_8989 + 1;
            int ifcLocalPlacement_21_1 = ifcBuildingStorey_8989 + 1;
            
            allFileLines.Add($"#{ifcRelAggregates3_8989}=IFCRELAGGREGATES('RlAg{lastTickForIfcGUID}',#5,$,$,#20,(#{ifcBuildingStorey_8989}));");
            
            lastTickForIfcGUID++;
            allFileLines.Add($"#{ifcBuildingStorey_8989}=IFCBUILDINGSTOREY('Srfc{lastTickForIfcGUID}',#5,'Surface','Surface',$,#{ifcLocalPlacement_21_1},$,$,.ELEMENT.,0.);");
            allFileLines.Add($"#{ifcLocalPlacement_21_1}=IFCLOCALPLACEMENT(#21,#13);");



            comment = "/**Aggregating building-element-proxy (surface/triangles etc) into ground-floor:**/";
            allFileLines.Add(comment);



            // The variable is replaced by the built block; the polygons and property sets of the
            // input proxy were read to produce it.
            buildingElementProxyForSurface = CreateBuildingElementProxyForGroundFloor(buildingElementProxyForSurface, allFileLines.Count, ifcBuildingStorey_8989, ifcLocalPlacement_21_1);
            for (int k = 0; k < buildingElementProxyForSurface.stringsForIfc.Count; k++)
            {
                allFileLines.Add(buildingElementProxyForSurface.stringsForIfc[k]);
            }
            allFileLines.Add("");

            buildingElementProxiesForConsole.Add(buildingElementProxyForSurface);

            // we need string with ALL building-element-proxy
            // we need convert from List to string, separated by comma:
            int ifcRelContainedInSpatialStructure_8988 = allFileLines.Count;
            lastTickForIfcGUID++;
            string ifcRelContainedInSpatialStructure_8988_1 = $"#{ifcRelContainedInSpatialStructure_8988}= IFCRELCONTAINEDINSPATIALSTRUCTURE('RCSS{lastTickForIfcGUID}',#5,$,$,(";
            // With a single proxy the containment list holds just its id.
            int count = buildingElementProxiesForConsole.Count - 1;
            for (int k = 0; k < buildingElementProxiesForConsole.Count; k++)
            {
                ifcRelContainedInSpatialStructure_8988_1 += $"#{buildingElementProxiesForConsole[k].idBuildingElementProxy}";
                if (k != count)
                {
                    ifcRelContainedInSpatialStructure_8988_1 += ",";
                }
            }
            ifcRelContainedInSpatialStructure_8988_1 += $"),#{ifcBuildingStorey_8989});";
            allFileLines.Add(ifcRelContainedInSpatialStructure_8988_1);

            allFileLines.Add("ENDSEC;");
            string eof = "END-ISO-10303-21;";
            allFileLines.Add(eof);



            // Same time-based naming as in SaveProxiesToIfc, with more underscores between the
            // parts.
            string filepath = $@"C:\Temp\AlreVan-{DateTime.Now.Year}-{DateTime.Now.Month}-{DateTime.Now.Day}____{DateTime.Now.Hour}-{DateTime.Now.Minute}-{DateTime.Now.Second}___{DateTime.Now.Millisecond}.ifc";
            File.WriteAllLines(filepath, allFileLines);
            Process.Start(new ProcessStartInfo(@filepath)
            {
                UseShellExecute = true
            });
        }
        /// <summary>
        /// Turns one proxy into IFC text: it reserves nine ids from freeIdForIFC (containment,
        /// proxy, type, type relation, placement, product shape, shape representation, shell model,
        /// closed shell), then numbers the faces, then, for each property set, a definition
        /// relation, the set and one single value per property. The defaults 5, 13 and 9 match the
        /// fixed block ids, and the IFC4X1 writer passes its own variables. The callers use only
        /// idBuildingElementProxy and stringsForIfc.
        /// </summary>
        public BuildingElementProxyWithPolygons CreateBuildingElementProxyForGroundFloorForInfraworks(BuildingElementProxyWithPolygons proxy, int freeIdForIFC, int idOfBuildingElementStorey, int  idOfLocalPlacementOfStorey, int idOwnerHistory=5, int idAxisPlacement3dFirst=13, int idGeoRepresentationContext=9)
            {
            BuildingElementProxyWithPolygons proxyOut = new BuildingElementProxyWithPolygons();
            proxyOut.stringsForIfc = new List<string>();
            // Example: freeIdForIFC 40 gives containment 40, proxy 41, type 42, type relation 43,
            // placement 44, shapes 45 to 47 and closed shell 48, and the faces start at 49.
            int id_rel1 = freeIdForIFC;             int id_proxy = id_rel1 + 1;             proxyOut.idBuildingElementProxy = id_proxy;
            int id_testType = id_proxy + 1;         int id_rel2 = id_testType + 1;          int id_localP = id_rel2 + 1;
            int id_shape1 = id_localP + 1;          int id_shape2 = id_shape1 + 1;          int id_shape3 = id_shape2 + 1;
            int id_set = id_shape3 + 1;
            freeIdForIFC = id_set + 1;

            lastTickForIfcGUID++;
            // This row is kept only in ifcRelContainedInSpatialStructure and never added to
            // stringsForIfc; the writers list the proxy in one containment per storey instead.
            string row1 = $"#{id_rel1}= IFCRELCONTAINEDINSPATIALSTRUCTURE('r4px{lastTickForIfcGUID}',#{idOwnerHistory},$,$,(#{id_proxy}),#{idOfBuildingElementStorey});"; 
            //
            lastTickForIfcGUID++;
            // Name and description pass through StepString. The placement points at the storey
            // placement, whose chain ends at the origin with identity axes, so face coordinates
            // are used as given.
            string row2 = $"#{id_proxy}= IFCBUILDINGELEMENTPROXY('prox{lastTickForIfcGUID}',#{idOwnerHistory},'{StepString(proxy.proxyName)}','{StepString(proxy.proxyDescription)}',$,#{id_localP},#{id_shape1},$,$);";             
            lastTickForIfcGUID++;
            // Every proxy gets its own type object of kind NOTDEFINED, linked to it by the next
            // row.
            string row3 = $"#{id_testType}= IFCBUILDINGELEMENTPROXYTYPE('PxTp{lastTickForIfcGUID}',#{idOwnerHistory},'','',$,$,$,$,$,.NOTDEFINED.);";             
            lastTickForIfcGUID++;
            string row4 = $"#{id_rel2}= IFCRELDEFINESBYTYPE('RlTp{lastTickForIfcGUID}',#{idOwnerHistory},$,$,(#{id_proxy}),#{id_testType});"; 
            //
            string row5 = $"#{id_localP}= IFCLOCALPLACEMENT(#{idOfLocalPlacementOfStorey},#{idAxisPlacement3dFirst});";
            //
            string row6 = $"#{id_shape1}= IFCPRODUCTDEFINITIONSHAPE($,$,(#{id_shape2}));"; 
            // A 'Body' representation of kind 'SurfaceModel' in the context passed in.
            string row7 = $"#{id_shape2}= IFCSHAPEREPRESENTATION(#{idGeoRepresentationContext},'Body','SurfaceModel',(#{id_shape3}));";
            //
            string row8 = $"#{id_shape3}= IFCSHELLBASEDSURFACEMODEL((#{id_set}));"; 
            //
            proxyOut.ifcRelContainedInSpatialStructure = row1;
            proxyOut.stringsForIfc.Add(row2);
            proxyOut.stringsForIfc.Add(row3);
            proxyOut.stringsForIfc.Add(row4);
            proxyOut.stringsForIfc.Add(row5);
            proxyOut.stringsForIfc.Add(row6);
            proxyOut.stringsForIfc.Add(row7);
            proxyOut.stringsForIfc.Add(row8);


            List<FaceForClosedShell> allfaces = new List<FaceForClosedShell>();
            for (int i = 0; i < proxy.polygonsInProxy.Count; i++)
            {
                // Each polygon becomes a face whose ids start at freeIdForIFC; the next face
                // starts after its lastUsedIdForIFC, so faces never share ids.
                FaceForClosedShell face = new FaceForClosedShell(proxy.polygonsInProxy[i], freeIdForIFC);
                allfaces.Add(face);
                for (int k = 0; k < face.stringsForIfcFace.Count; k++)
                {
                    proxyOut.stringsForIfc.Add(face.stringsForIfcFace[k]);
                }
                freeIdForIFC = face.lastUsedIdForIFC + 1;
            }

            // The closed shell is written after its faces and lists their idOfFace values in
            // polygon order.
            string row9 = $"#{id_set}= IFCCLOSEDSHELL((";
            StringBuilder builder = new StringBuilder();
            builder.Append(row9);
            for (int i = 0; i < allfaces.Count; i++)
            {
                builder.Append($"#{allfaces[i].idOfFace}");
                if (i < allfaces.Count - 1) { builder.Append(","); }
            }
            builder.Append("));");
            row9 = builder.ToString();
            proxyOut.stringsForIfc.Add(row9);


            for (int i = 0; i < proxy.ifcProxyPropertiesSets.Count; i++)
            {
                ProxyPropertySet IfcBuildingElementProxyPropertyInOneSet = proxy.ifcProxyPropertiesSets[i];

                // Two ids per set, one for the relation and one for the set; the set line is added
                // after all of its values because its text is only finished inside the value loop.
                int id_propertyHead1 = freeIdForIFC; freeIdForIFC++;
                int id_propertyHead2 = freeIdForIFC; freeIdForIFC++;


                lastTickForIfcGUID++;
                string rowProp1 = $"#{id_propertyHead1}= IFCRELDEFINESBYPROPERTIES('RDPr{lastTickForIfcGUID}',#{idOwnerHistory},$,$,(#{id_proxy}),#{id_propertyHead2});";
                proxyOut.stringsForIfc.Add(rowProp1);

                lastTickForIfcGUID++;
                string rowProp2 = $"#{id_propertyHead2}= IFCPROPERTYSET('PrSt{lastTickForIfcGUID}',#{idOwnerHistory},'{StepString(IfcBuildingElementProxyPropertyInOneSet.propertySetName)}',$,(#";
                // The set's list is closed only when the last property is reached, so each set
                // needs at least one property.
                int controlValue = IfcBuildingElementProxyPropertyInOneSet.ifcProxyProperties.Count - 1;
                for (int k = 0; k < IfcBuildingElementProxyPropertyInOneSet.ifcProxyProperties.Count; k++)
                {
                    ProxyProperty proxyProperty = IfcBuildingElementProxyPropertyInOneSet.ifcProxyProperties[k];
                    int id_singleValue = freeIdForIFC;
                    freeIdForIFC++;

                    // Strings fix
                    if (string.IsNullOrEmpty(proxyProperty.PropertyValue))
                    {
                        // An empty or null value is written as '-'.
                        proxyProperty.PropertyValue = "-";
                    }
                    else
                    {
                        // A value with a '.' that parses as a number becomes three-decimal text,
                        // '0.16' gives '0.160'; a text such as 'A.B' stays as it is because the
                        // FormatException is swallowed.
                        if (proxyProperty.PropertyValue.Contains("."))
                        {
                            try { proxyProperty.PropertyValue = MillimetersFix3Digits(proxyProperty.PropertyValue); } catch (Exception) { };
                        }
                    }

                    // The name and value are placed inside quotes with StepString, so a quote
                    // or a backslash in either stays inside the STEP string.
                    string rowProp3 = $"#{id_singleValue}= IFCPROPERTYSINGLEVALUE('{StepString(proxyProperty.PropertyName)}',$,IFCLABEL('{StepString(proxyProperty.PropertyValue)}'),$);";  //=IFCPROPERTYSINGLEVALUE('Name',$,IFCLABEL('0.160'),$);
                    proxyOut.stringsForIfc.Add(rowProp3);

                    // Builds the list one id at a time, e.g. '(#61,#62,#63));', and the last
                    // property writes the closing brackets.
                    if (k != controlValue) { rowProp2 = rowProp2 + $"{id_singleValue},#"; }
                    else if (k == controlValue) { rowProp2 = rowProp2 + $"{id_singleValue}));"; }
                }
                proxyOut.stringsForIfc.Add(rowProp2);

            }




            return proxyOut;
        }
        /// <summary>
        /// Same output and id layout as CreateBuildingElementProxyForGroundFloorForInfraworks, but
        /// with owner history 5, axes 13 and context 9 written as literals; the IFC2X3 writers use
        /// it.
        /// </summary>
        public BuildingElementProxyWithPolygons CreateBuildingElementProxyForGroundFloor(BuildingElementProxyWithPolygons proxy, int freeIdForIFC, int idOfBuildingElementStorey, int idOfLocalPlacementOfStorey)
        {
            BuildingElementProxyWithPolygons proxyOut = new BuildingElementProxyWithPolygons();
            proxyOut.stringsForIfc = new List<string>();

            int id_rel1 = freeIdForIFC; int id_proxy = id_rel1 + 1; proxyOut.idBuildingElementProxy = id_proxy;
            int id_testType = id_proxy + 1; int id_rel2 = id_testType + 1; int id_localP = id_rel2 + 1;
            int id_shape1 = id_localP + 1; int id_shape2 = id_shape1 + 1; int id_shape3 = id_shape2 + 1;
            int id_set = id_shape3 + 1;
            freeIdForIFC = id_set + 1;

            lastTickForIfcGUID++;
            // Kept only in ifcRelContainedInSpatialStructure, as in the other builder; the callers
            // write their own containment per storey.
            string row1 = $"#{id_rel1}= IFCRELCONTAINEDINSPATIALSTRUCTURE('r4px{lastTickForIfcGUID}',#5,$,$,(#{id_proxy}),#{idOfBuildingElementStorey});";
            lastTickForIfcGUID++;
            string row2 = $"#{id_proxy}= IFCBUILDINGELEMENTPROXY('prox{lastTickForIfcGUID}',#5,'{StepString(proxy.proxyName)}','{StepString(proxy.proxyDescription)}',$,#{id_localP},#{id_shape1},$,$);";
            lastTickForIfcGUID++;
            string row3 = $"#{id_testType}= IFCBUILDINGELEMENTPROXYTYPE('PxTp{lastTickForIfcGUID}',#5,'','',$,$,$,$,$,.NOTDEFINED.);";
            lastTickForIfcGUID++;
            string row4 = $"#{id_rel2}= IFCRELDEFINESBYTYPE('RlTp{lastTickForIfcGUID}',#5,$,$,(#{id_proxy}),#{id_testType});";
            // The proxy placement hangs under the storey placement with the literal identity axes
            // 13.
            string row5 = $"#{id_localP}= IFCLOCALPLACEMENT(#{idOfLocalPlacementOfStorey},#13);";
            string row6 = $"#{id_shape1}= IFCPRODUCTDEFINITIONSHAPE($,$,(#{id_shape2}));";
            string row7 = $"#{id_shape2}= IFCSHAPEREPRESENTATION(#9,'Body','SurfaceModel',(#{id_shape3}));";
            string row8 = $"#{id_shape3}= IFCSHELLBASEDSURFACEMODEL((#{id_set}));";
            proxyOut.ifcRelContainedInSpatialStructure = row1;
            proxyOut.stringsForIfc.Add(row2);
            proxyOut.stringsForIfc.Add(row3);
            proxyOut.stringsForIfc.Add(row4);
            proxyOut.stringsForIfc.Add(row5);
            proxyOut.stringsForIfc.Add(row6);
            proxyOut.stringsForIfc.Add(row7);
            proxyOut.stringsForIfc.Add(row8);


            List<FaceForClosedShell> allfaces = new List<FaceForClosedShell>();
            for (int i = 0; i < proxy.polygonsInProxy.Count; i++)
            {
                FaceForClosedShell face = new FaceForClosedShell(proxy.polygonsInProxy[i], freeIdForIFC);
                allfaces.Add(face);
                for (int k = 0; k < face.stringsForIfcFace.Count; k++)
                {
                    proxyOut.stringsForIfc.Add(face.stringsForIfcFace[k]);
                }
                freeIdForIFC = face.lastUsedIdForIFC + 1;
            }
            string row9 = $"#{id_set}= IFCCLOSEDSHELL((";
            StringBuilder builder = new StringBuilder();
            builder.Append(row9);
            for (int i = 0; i < allfaces.Count; i++)
            {
                builder.Append($"#{allfaces[i].idOfFace}");
                if (i < allfaces.Count - 1)
                {
                    builder.Append(",");
                }
            }
            builder.Append("));");
            row9 = builder.ToString();
            proxyOut.stringsForIfc.Add(row9);


            for (int i = 0; i < proxy.ifcProxyPropertiesSets.Count; i++)
            {
                ProxyPropertySet IfcBuildingElementProxyPropertyInOneSet = proxy.ifcProxyPropertiesSets[i];

                int id_propertyHead1 = freeIdForIFC; freeIdForIFC++;
                int id_propertyHead2 = freeIdForIFC; freeIdForIFC++;


                lastTickForIfcGUID++;
                string rowProp1 = $"#{id_propertyHead1}= IFCRELDEFINESBYPROPERTIES('RDPr{lastTickForIfcGUID}',#5,$,$,(#{id_proxy}),#{id_propertyHead2});";
                proxyOut.stringsForIfc.Add(rowProp1);

                lastTickForIfcGUID++;
                string rowProp2 = $"#{id_propertyHead2}= IFCPROPERTYSET('PrSt{lastTickForIfcGUID}',#5,'{StepString(IfcBuildingElementProxyPropertyInOneSet.propertySetName)}',$,(#";
                int controlValue = IfcBuildingElementProxyPropertyInOneSet.ifcProxyProperties.Count - 1;
                for (int k = 0; k < IfcBuildingElementProxyPropertyInOneSet.ifcProxyProperties.Count; k++)
                {
                    ProxyProperty proxyProperty = IfcBuildingElementProxyPropertyInOneSet.ifcProxyProperties[k];
                    int id_singleValue = freeIdForIFC;
                    freeIdForIFC++;

                    // Strings fix
                    if (string.IsNullOrEmpty(proxyProperty.PropertyValue))
                    {
                        // Same value rules as the other builder: '-' for empty values and three
                        // decimals for numeric text that holds a dot.
                        proxyProperty.PropertyValue = "-";
                    }
                    else
                    {
                        if (proxyProperty.PropertyValue.Contains("."))
                        {
                            try { proxyProperty.PropertyValue = MillimetersFix3Digits(proxyProperty.PropertyValue); } catch (Exception) { };
                        }
                    }

                    string rowProp3 = $"#{id_singleValue}= IFCPROPERTYSINGLEVALUE('{StepString(proxyProperty.PropertyName)}',$,IFCLABEL('{StepString(proxyProperty.PropertyValue)}'),$);";  //=IFCPROPERTYSINGLEVALUE('Name',$,IFCLABEL('0.160'),$);
                    proxyOut.stringsForIfc.Add(rowProp3);

                    if (k != controlValue) { rowProp2 = rowProp2 + $"{id_singleValue},#"; }
                    else if (k == controlValue) { rowProp2 = rowProp2 + $"{id_singleValue}));"; }
                }
                proxyOut.stringsForIfc.Add(rowProp2);

            }




            return proxyOut;
        }
        /// <summary>
        /// Appends num points to each list, on circles of radius Diameter/2 around the pipe's two
        /// end points, both perpendicular to the pipe axis and in the same order, so point i at the
        /// begin faces point i at the end. The lists are not cleared first. Diameter and all
        /// coordinates must parse as numbers, and the radius stays in the diameter's own unit with
        /// no scaling.
        /// </summary>
        public void Calculate3Dcircles(IfcDabaBase.Pipe pipe, List<PointXYZ> ptsXYZbegin, List<PointXYZ> ptsXYZend, int num = 24  )
        {            
            double r = Convert.ToDouble(pipe.Diameter) / 2;
            // The same radius at both ends keeps the tube's cross-section constant.
            double rEnd = r;
            
            double x0 = Convert.ToDouble(pipe.LocationBegin.X);
            double y0 = Convert.ToDouble(pipe.LocationBegin.Y);
            double z0 = Convert.ToDouble(pipe.LocationBegin.Z);

            double x1 = Convert.ToDouble(pipe.LocationEnd.X);
            double y1 = Convert.ToDouble(pipe.LocationEnd.Y);
            double z1 = Convert.ToDouble(pipe.LocationEnd.Z);

            // c and s are the cosine and sine of the plan direction; for dy = 0, Math.Sign gives
            // 0, so s is 0 and c is ±1. When both ends share x and y the plan length is 0, c is
            // NaN, and every point comes out NaN.
            double c = (x1 - x0) / Math.Sqrt((x1 - x0) * (x1 - x0) + (y1 - y0) * (y1 - y0));
            double s = Math.Sign(y1 - y0) * Math.Sqrt(1 - c * c);
            
            // cosGamma is dz over the 3D length, and sinGamma, the plan length over it, is never
            // negative. For a level pipe, cosGamma is 0 and sinGamma is 1.
            double cosGamma = (z1 - z0) / Math.Sqrt((x1 - x0) * (x1 - x0) + (y1 - y0) * (y1 - y0) + (z1 - z0) * (z1 - z0));
            double sinGamma = Math.Sqrt(1 - cosGamma * cosGamma);

            double deltaAngle = 2 * Math.PI / num;
            for (int i = 0; i < num; ++i)
            {
                PointXYZ xyz0 = new PointXYZ();
                PointXYZ xyz1 = new PointXYZ();

                // The local circle point (xp, yp, 0) is mapped onto two axes at right angles to
                // the pipe, (c·cosGamma, s·cosGamma, -sinGamma) and (-s, c, 0); zp is always 0, so
                // the terms using it vanish.
                double xp = r * Math.Cos(i * deltaAngle);
                double yp = r * Math.Sin(i * deltaAngle);
                double zp = 0;
                // For a level pipe along +x (c 1, s 0, cosGamma 0, sinGamma 1) this gives x = x0,
                // y = y0 + yp and z = z0 - xp, a circle in the y-z plane around the begin point.
                xyz0.x = x0 + c * cosGamma * xp - s * yp + c * sinGamma * zp;
                xyz0.y = y0 + s * cosGamma * xp + c * yp + s * sinGamma * zp;
                xyz0.z = z0 - sinGamma * xp + cosGamma * zp;

                xp = rEnd * Math.Cos(i * deltaAngle);
                yp = rEnd * Math.Sin(i * deltaAngle);
                zp = 0;
                xyz1.x = x1 + c * cosGamma * xp - s * yp + c * sinGamma * zp;
                xyz1.y = y1 + s * cosGamma * xp + c * yp + s * sinGamma * zp;
                xyz1.z = z1 - sinGamma * xp + cosGamma * zp;

                ptsXYZbegin.Add(xyz0);
                ptsXYZend.Add(xyz1);
            }
        }
        /// <summary>
        /// Builds a pipe as two end loops and quantityOfPoints side quads, 26 polygons for the
        /// default 24; the end circles come from Calculate3Dcircles.
        /// </summary>
        public Pipe3d CreatePolyloopsForPipe(IfcDabaBase.Pipe pipe, int quantityOfPoints = 24)
        {
            Pipe3d pipe3d = new Pipe3d();

            List<PointXYZ> pt1s = new List<PointXYZ>();
            List<PointXYZ> pt2s = new List<PointXYZ>();

            Calculate3Dcircles(pipe, pt1s, pt2s, quantityOfPoints);

            int controlValue = quantityOfPoints - 1;
            Polygon circle1 = new Polygon();
            for (int i = 0; i < quantityOfPoints; i++)
            {
                circle1.points.Add(pt1s[i]);
            }
            pipe3d.polygons.Add(circle1);

            Polygon circle2 = new Polygon();
            for (int i = 0; i < quantityOfPoints; i++)
            {
                circle2.points.Add(pt2s[i]);
            }
            pipe3d.polygons.Add(circle2);

            for (int i = 0; i < quantityOfPoints; i++)
            {
                // Side quads run begin i, begin m, end m, end i, with m wrapping from the last
                // point back to 0 so the tube closes.
                int m = i + 1;
                if (i == controlValue) { m = 0; }

                Polygon tube = new Polygon();
                tube.points.Add(pt1s[i]);
                tube.points.Add(pt1s[m]);
                tube.points.Add(pt2s[m]);
                tube.points.Add(pt2s[i]);

                pipe3d.polygons.Add(tube);

            }

            return pipe3d;
        }
        /// <summary>
        /// Rotates a point about the vertical axis through (centerX, centerY, centerZ): shift to
        /// the centre, rotate with RotateOZ, shift back. cosAlpha and sinAlpha are taken as given
        /// and are not checked to form a unit pair.
        /// </summary>
        public PointXYZ Rotate(PointXYZ p, double cosAlpha, double sinAlpha, double centerX, double centerY, double centerZ)
        {
            p.x = p.x - centerX;
            p.y = p.y - centerY;
            p.z = p.z - centerZ;
            p = RotateOZ(p, cosAlpha, sinAlpha);
            p.x = p.x + centerX;
            p.y = p.y + centerY;
            p.z = p.z + centerZ;
            return p;
        }
        /// <summary>
        /// Standard rotation about z, counter-clockwise for a positive angle, with z unchanged;
        /// with cos 0 and sin 1, (1, 0) becomes (0, 1). Returns a new point.
        /// </summary>
        public PointXYZ RotateOZ(PointXYZ point, double cos_alpha, double sin_alpha)
        {
            PointXYZ p = new PointXYZ()
            {
                x = point.x * cos_alpha - point.y * sin_alpha,
                y = point.x * sin_alpha + point.y * cos_alpha,
                z = point.z
            };
            return p;
        }
        public Pipe3d pipe3d = new Pipe3d();

        /// <summary>
        /// Shared by every instance and export in the process. It starts from the clock's tick
        /// count when the type is initialised and is only ever incremented, so each GlobalId text
        /// is distinct within a run, and a later run starts from a larger tick value.
        /// </summary>
        public static long lastTickForIfcGUID = DateTime.Now.Ticks;
    }
}
