/*
 * A Pipe that also carries a string id and a list of polygons, which starts empty.
 */
using System.Collections.Generic;

using IfcDabaBase;

namespace IfcExport
{
	public class Pipe3d : Pipe
	{
		#region Properties
		public string pipes_id
		{
			get; set;
		}
		public List<Polygon> polygons = new List<Polygon>();
		#endregion
	}
}
