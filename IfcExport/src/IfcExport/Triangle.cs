/*
 * Represents a triangle by three point indices and, optionally, the points themselves. The integer
 * constructor stores only the indices and leaves pt1 to pt3 at their defaults. The string
 * constructor parses each index and looks up its point in allPts, so the indices are zero-based
 * positions in that list.
 */
using System;
using System.Collections.Generic;

namespace IfcExport
{
    public class Triangle
    {
        public int pt1Number;
        public int pt2Number;
        public int pt3Number;

        public PointXYZ pt1;
        public PointXYZ pt2;
        public PointXYZ pt3;

        public Triangle(int pt1Num, int pt2Num, int pt3Num)
        {
            this.pt1Number = pt1Num;
            this.pt2Number = pt2Num;
            this.pt3Number = pt3Num;
        }

        public Triangle(string pt1Num, string pt2Num, string pt3Num, List<PointXYZ> allPts)
        {
            // Convert.ToInt32 throws FormatException on non-numeric text and returns 0 for null.
            // For example, "4" selects allPts[4], while an index at or past allPts.Count throws
            // ArgumentOutOfRangeException.
            this.pt1Number = Convert.ToInt32(pt1Num);
            this.pt1 = allPts[this.pt1Number];

            this.pt2Number = Convert.ToInt32(pt2Num);
            this.pt2 = allPts[this.pt2Number];

            this.pt3Number = Convert.ToInt32(pt3Num);
            this.pt3 = allPts[this.pt3Number];
        }
    }
}
