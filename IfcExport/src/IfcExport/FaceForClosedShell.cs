/*
 * Turns one polygon into the IFC text records for a face: an IFCFACE, its IFCFACEOUTERBOUND, an
 * IFCPOLYLOOP and one IFCCARTESIANPOINT per vertex. Entity ids are taken in a row starting at
 * freeIdForIfc: face, outer bound, poly loop, then each point in vertex order. The records are
 * gathered in stringsForIfcFace in that same order, and lastUsedIdForIFC reports the last id taken
 * so the caller can continue numbering after it.
 */
using System;
using System.Collections.Generic;
using System.Linq;


namespace IfcExport
{
	public class FaceForClosedShell
	{		
		#region Properties		
		/// <summary>
		/// Ids of the cartesian points, in vertex order; the poly loop references them in this
		/// order.
		/// </summary>
		public List<int> pointsIDs;
		public int idOfFace { get; set; }
		public int idOfFaceOuterBoundary { get; set; }
		public int idOfPolyLoop { get; set; }
		/// <summary>
		/// Last id used by this face. For example, freeIdForIfc = 10 and a triangle use ids 10 to
		/// 15, so this is 15 and the next free id is 16.
		/// </summary>
		public int lastUsedIdForIFC { get; set; }
		public string ifcFace { get; set; }
		public string ifcFaceOuterBoundary { get; set; }
		public string ifcPolyLoop { get; set; }
		public List<string> ifcCartesianPoints;
		/// <summary>
		/// Every record of the face, in the order face, outer bound, poly loop, then one line per
		/// point.
		/// </summary>
		public List<string> stringsForIfcFace;
		/// <summary>
		/// Vertices rounded to 3 decimals, as they were written into the cartesian point records.
		/// </summary>
		public List<PointXYZ> pointsXYZ;
		#endregion
		#region Methods
		/// <summary>
		/// freeIdForIfc is a value parameter, so the increments below stay local; callers read
		/// lastUsedIdForIFC instead.
		/// </summary>
		public FaceForClosedShell(Polygon Polygon, int freeIdForIfc)
		{
			this.stringsForIfcFace = new List<string>();
			this.idOfFace = freeIdForIfc;
			freeIdForIfc++;
			this.idOfFaceOuterBoundary = this.idOfFace + 1;
			freeIdForIfc++;
			this.idOfPolyLoop = this.idOfFaceOuterBoundary + 1;
			freeIdForIfc++;

			this.ifcFace = String.Format(@"#{0}= IFCFACE((#{1}));", this.idOfFace, this.idOfFaceOuterBoundary);
			this.stringsForIfcFace.Add(this.ifcFace);
			this.ifcFaceOuterBoundary = String.Format(@"#{0}= IFCFACEOUTERBOUND(#{1},.T.);", this.idOfFaceOuterBoundary, this.idOfPolyLoop);
			this.stringsForIfcFace.Add(this.ifcFaceOuterBoundary);
			// The loop is left open here; the point references and the closing "));" are appended
			// below.
			this.ifcPolyLoop = String.Format(@"#{0}= IFCPOLYLOOP((", this.idOfPolyLoop);
			this.pointsIDs = new List<int>();
			for (int i = 0; i < Polygon.points.Count; i++)
			{
				// Point ids follow the poly loop id directly, so they match the ids given to the
				// cartesian points in the second loop.
				int pointId = this.idOfPolyLoop + 1 + i;
				this.pointsIDs.Add(pointId);
				this.ifcPolyLoop += String.Format(@"#{0}", pointId);
				// A comma goes between references but not after the last one, e.g. "#13,#14,#15".
				if(i < Polygon.points.Count - 1)
				{
					this.ifcPolyLoop += ",";
				}
			}
			this.ifcPolyLoop += @"));";
			this.stringsForIfcFace.Add(this.ifcPolyLoop);
			this.ifcCartesianPoints = new List<string>();
			this.pointsXYZ = new List<PointXYZ>();
			for (int i = 0; i < Polygon.points.Count; i++)
			{
				PointXYZ tempPointXYZ = new PointXYZ();
				tempPointXYZ.x = Polygon.points[i].x;
				tempPointXYZ.x = Math.Round(tempPointXYZ.x, 3);
				tempPointXYZ.y = Polygon.points[i].y;
				tempPointXYZ.y = Math.Round(tempPointXYZ.y, 3);
				tempPointXYZ.z = Polygon.points[i].z;
				tempPointXYZ.z = Math.Round(tempPointXYZ.z, 3);
				pointsXYZ.Add(tempPointXYZ);

				int pointId = this.idOfPolyLoop + 1 + i;
				// Counts one id per point, so that lastUsedIdForIFC ends up covering the whole
				// point range.
				freeIdForIfc++;

				// ToString follows the current culture, so a comma decimal separator is changed to
				// the dot that IFC text needs.
				string pointX = tempPointXYZ.x.ToString().Replace(",", ".");
				string pointY = tempPointXYZ.y.ToString().Replace(",", ".");
				string pointZ = tempPointXYZ.z.ToString().Replace(",", ".");
				// Whole numbers have no fraction part after rounding, e.g. 2 becomes "2.000".
				if (!pointX.Contains(@"."))
				{
					pointX += ".000";
				}
				if (!pointY.Contains(@"."))
				{
					pointY += ".000";
				}
				if (!pointZ.Contains(@"."))
				{
					pointZ += ".000";
				}

				string[] pointXSplitted = pointX.Split(new char[] { '.' });
				string[] pointYSplitted = pointY.Split(new char[] { '.' });
				string[] pointZSplitted = pointZ.Split(new char[] { '.' });
				// Pads the fraction to three digits: "1.5" becomes "1.500". Once padded, the
				// length-2 check below no longer matches.
				if(pointXSplitted[1].Length == 1)
				{
					pointXSplitted[1] += "00";
					pointX = pointXSplitted[0] + "." + pointXSplitted[1];
				}
				if(pointYSplitted[1].Length == 1)
				{
					pointYSplitted[1] += "00";
					pointY = pointYSplitted[0] + "." + pointYSplitted[1];
				}
				if(pointZSplitted[1].Length == 1)
				{
					pointZSplitted[1] += "00";
					pointZ = pointZSplitted[0] + "." + pointZSplitted[1];
				}
				// Pads a two-digit fraction: "1.25" becomes "1.250".
				if (pointXSplitted[1].Length == 2)
				{
					pointXSplitted[1] += "0";
					pointX = pointXSplitted[0] + "." + pointXSplitted[1];
				}
				if(pointYSplitted[1].Length == 2)
				{
					pointYSplitted[1] += "0";
					pointY = pointYSplitted[0] + "." + pointYSplitted[1];
				}
				if(pointZSplitted[1].Length == 2)
				{
					pointZSplitted[1] += "0";
					pointZ = pointZSplitted[0] + "." + pointZSplitted[1];
				}	
			
				string strTemp = String.Format(@"#{0}= IFCCARTESIANPOINT(({1}, {2}, {3}));",
					pointId,
					pointX,
					pointY,
					pointZ);
				this.ifcCartesianPoints.Add(strTemp);
				this.stringsForIfcFace.Add(strTemp);
			}
			// freeIdForIfc now points one past the last point id.
			this.lastUsedIdForIFC = freeIdForIfc - 1;
		}
		#endregion
	}
}
