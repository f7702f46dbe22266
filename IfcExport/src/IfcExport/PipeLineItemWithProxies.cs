/*
 * Groups building element proxies under a pipeline item's name and type; the proxy list starts
 * empty.
 */
using System.Collections.Generic;


namespace IfcExport
{
	public class PipeLineItemWithProxies
	{		
		#region Properties
		public string PipeLineItemName
		{
			get; set;
		}
		public string PipeLineType
		{
			get; set;
		}
		public List<BuildingElementProxyWithPolygons> proxiesOfPipeLineItem = new List<BuildingElementProxyWithPolygons>();
		#endregion
	}
}
