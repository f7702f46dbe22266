/*
 * Holds a manhole's position, diameter, radius and a list of points around its axis. Each property
 * just reads or writes its private field. Diameter and radius are stored separately, and neither
 * is derived from the other.
 */
using System.Collections.Generic;

using IfcDabaBase;

namespace IfcExport
{
	public struct ManHoleCylindrical_AxisEndPoint
	{
		#region Properties
		private double manHoleX, manHoleY, manHoleZ, manHoleDiameter, manHoleRadius;

		public double manholesX
		{
			get
			{
				return manHoleX;
			}
			set
			{
				this.manHoleX = value;
			}
		}
		public double manholesY
		{
			get
			{
				return manHoleY;
			}
			set
			{
				this.manHoleY = value;
			}
		}
		public double manholesZ
		{
			get
			{
				return manHoleZ;
			}
			set
			{
				this.manHoleZ = value;
			}
		}
		public double diameter
		{
			get
			{
				return manHoleDiameter;
			}
			set
			{
				this.manHoleDiameter = value;
			}
		}
		public double radius
		{
			get
			{
				return manHoleRadius;
			}
			set
			{
				this.manHoleRadius = value;
			}
		}
		/// <summary>
		/// Not set by the struct itself, so it is null unless a caller assigns it.
		/// </summary>
		public List<PointXYZ> pointsAroundAxis;
		#endregion
	}
}
