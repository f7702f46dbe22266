/*
 * Gathers the line entities that a filtered AutoCAD selection returns and appends each one's
 * entity name, layer, a 0 in explodeList and its endpoints to four caller-owned lists, which stay
 * index-aligned.
 */
using System;

namespace AutoCADControl
{
	public partial class ctlAutoCAD : System.Windows.Forms.UserControl, IMessageFilter
    {
		public void GetSelectionObject(dynamic corner1, dynamic corner2, dynamic gpcode, dynamic dataValue, ref System.Collections.Generic.List<string> entityNameList, ref System.Collections.Generic.List<double[]> coordinatesList, ref System.Collections.Generic.List<string> layerList, ref System.Collections.Generic.List<float> explodeList)
		{
			string entityType = null;
			double[] coords;
			int NoObj;
			int i;
			dynamic SelectionSet = null;
			// If the active selection set cannot be read, a named set is added instead; a failure
			// there leaves SelectionSet null, and the next block then throws and exits silently.
			try {
				SelectionSet = (AcadApp.ActiveDocument.ActiveSelectionSet);
			} catch {
				try {
					SelectionSet = (AcadApp.ActiveDocument.SelectionSets.Add("currentselectionset"));
				} catch (Exception ex) {
				}
			}
			try {
				// Clearing first means only this call's matches are counted.
				SelectionSet.Clear();
				SelectionSet.Select(5, corner1, corner2, gpcode, dataValue);
				NoObj = SelectionSet.count;
				for (i = 0; i <= NoObj - 1; i++) {
					//entity type
					entityType = SelectionSet(i).EntityName;
					// Only AcDbLine entities are kept, compared case-insensitively.
					if (entityType.ToUpper() == "ACDBLINE") {
						entityNameList.Add(entityType);
						layerList.Add(SelectionSet(i).Layer);
						explodeList.Add(0F);
						// Holds start X, Y, Z at indexes 0 to 2, then end X, Y, Z at 3 to 5.
						coords = new double[6];
						//X1 value
						coords[0] = SelectionSet(i).StartPoint[0];
						//Y1 value
						coords[1] = SelectionSet(i).StartPoint[1];
						//Z1 value
						coords[2] = SelectionSet(i).StartPoint[2];
						//X2 value
						coords[3] = SelectionSet(i).EndPoint[0];
						//Y2 value
						coords[4] = SelectionSet(i).EndPoint[1];
						//Z2 value
						coords[5] = SelectionSet(i).EndPoint[2];
						coordinatesList.Add(coords);
					}
				}
			} catch (Exception ex) {
			}
		}
    }
}
