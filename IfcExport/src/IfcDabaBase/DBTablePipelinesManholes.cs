/*
 * Loads every row of the manholes table into memory once, in manholes_id order, and then answers
 * lookups from that in-memory list without going back to the database. The constructor opens the
 * given connection, runs the query, copies each row's columns as text into a PipelineManholeItem,
 * and closes the connection again. Find and Select both read the shared tableList that the
 * constructor built. The type must be constructed before either method is called. Neither method
 * changes the list, so repeated calls see the same rows in the same order.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;

namespace IfcDabaBase
{
    /// <summary>
    /// One manhole row with every column kept as text. Each property is filled with ToString on the
    /// column value, so a database NULL (DBNull) arrives as an empty string rather than null, and
    /// callers parse numbers themselves.
    /// </summary>
    public class PipelineManholeItem
    {
        public string PipesId { get; set; }
        public string Id { get; set; }
        public string Name { get; set; }
        public string X { get; set; }
        public string Y { get; set; }
        public string Station { get; set; }
        public string Elevation { get; set; }
        /// <summary>
        /// InvertLevel is filled from the il_lt column, and the next property, Drope, from il_rt.
        /// The property names do not follow the column names here, so check the constructor mapping
        /// before relying on either one.
        /// </summary>
        public string InvertLevel { get; set; }
        public string Drope { get; set; }
        public string Slope { get; set; }
        public string Diameter { get; set; }
        public string Size { get; set; }
        public string Pop { get; set; }
        public string Height { get; set; }
        public string Ip { get; set; }
        public string CoordinateName { get; set; }
        public string Ground { get; set; }
        public string Shape { get; set; }
        public string InverLevel2 { get; set; }
        public string Type { get; set; }
        public string Discharge { get; set; }
        public string WallThick { get; set; }
        public string Receptor { get; set; }
        public string ProfileSize { get; set; }
        public string Material { get; set; }
        public string ManholesIl { get; set; }
        public string Azimut { get; set; }
        public string AngleRotate { get; set;}
    }

    public class DBTablePipelinesManholes
    {
        /// <summary>
        /// Built once by the constructor and only read afterwards, by Find and Select. Its order is
        /// the manholes_id order from the query, and row i in any Select result refers to the same
        /// manhole.
        /// </summary>
        private List<PipelineManholeItem> tableList;
        
        /// <summary>
        /// The connection must be closed on entry, because Open on an already open connection
        /// throws. After a successful load it is closed again, so the same connection can be handed
        /// to the next table loader. The table must contain every column named in the mapping
        /// below, or the DataRow indexer throws.
        /// </summary>
        public DBTablePipelinesManholes(DbConnection connection)
        { 
            DataTable myDataTable = null;
            // The ORDER BY fixes the row order of tableList, which Find and Select then preserve.
            var strQuery = "SELECT * FROM manholes order by manholes_id";

            try
            {
                connection.Open();
                myDataTable = new DataTable();
                tableList = new List<PipelineManholeItem>();
                using (DbCommand Cmd = connection.CreateCommand())
                {
                    Cmd.CommandText = strQuery;
                    // The whole result is pulled into the DataTable first, and the mapping loop
                    // then works on rows already in memory.
                    myDataTable.Load(Cmd.ExecuteReader());
                    foreach (DataRow dr in myDataTable.Rows)
                    {
                        // A missing column throws an ArgumentException here. The catch below
                        // rethrows it, so the constructor fails and no instance is returned.
                        var row = new PipelineManholeItem()
                        {
                            PipesId = dr["pipes_id"].ToString(),
                            Id = dr["manholes_id"].ToString(),
                            Name = dr["manholes_name"].ToString(),
                            X = dr["manholes_x"].ToString(),
                            Y = dr["manholes_y"].ToString(),
                            Station = dr["manholes_st"].ToString(),
                            Elevation = dr["manholes_ele"].ToString(),
                            InvertLevel = dr["il_lt"].ToString(),
                            Drope = dr["il_rt"].ToString(),
                            Slope = dr["slope"].ToString(),
                            Diameter = dr["diameter"].ToString(),
                            Size = dr["size"].ToString(),
                            Pop = dr["pop"].ToString(),
                            Height = dr["height"].ToString(),
                            Ip = dr["ip"].ToString(),
                            CoordinateName = dr["manholes_coor"].ToString(),
                            Ground = dr["ground"].ToString(),
                            Shape = dr["shape"].ToString(),
                            InverLevel2 = dr["il2"].ToString(),
                            Type = dr["Type"].ToString(),
                            Discharge = dr["Discharge"].ToString(),
                            WallThick = dr["wall_thick"].ToString(),
                            Receptor = dr["receptor"].ToString(),
                            ProfileSize = dr["profile_size"].ToString(),
                            Material = dr["manholes_material"].ToString(),
                            ManholesIl = dr["manhole_IL"].ToString(),
                            Azimut = dr["azimut"].ToString(),
                            AngleRotate = dr["angleRotate"].ToString(),
                        };
                        tableList.Add(row);
                    }
                    

                }
                connection.Close();
            }
            catch (Exception ex)
            {
                
                throw ex;
            }
        }


        /// <summary>
        /// Only TableManholesField.PipesId is handled, matched by the enum's name. Any other field
        /// falls through to return null. The match is exact string equality on the stored text, so
        /// Find(PipesId, "3") returns every manhole whose pipes_id text is "3", in manholes_id
        /// order. When no manhole matches, the result is an empty list, not null.
        /// </summary>
        public List<PipelineManholeItem> Find(TableManholesField field, string value)
        {
            try
            {
                if (field.ToString() == "PipesId")
                {
                    return tableList.FindAll(p => p.PipesId == value);

                }
                
            }
            catch (Exception)
            {

                return null;
            }

            return null;
        }

        /// <summary>
        /// Returns one sequence per requested field, in the order requested. For example, fields
        /// [ManholesX, ManholesY] give result[0] with every X and result[1] with every Y, each
        /// holding tableList.Count items. Item i of both sequences belongs to the same manhole. A
        /// field with no branch below adds nothing, and every later entry then sits one position
        /// earlier than its field. Each entry is a deferred LINQ projection over tableList and is
        /// evaluated only when enumerated.
        /// </summary>
        public List<IEnumerable<string>> Select(List<TableManholesField> fields)
        {
            var result = new List<IEnumerable<string>>();
            try
            {
                foreach (var field in fields)
                {
                    
                    if (field == TableManholesField.PipesId)
                    {
                        result.Add(tableList.Select(p => p.PipesId));
                    }
                    else if (field == TableManholesField.ManholesId)
                    {
                        result.Add(tableList.Select(p => p.Id));
                    }
                    else if (field == TableManholesField.ManholesName)
                    {
                        result.Add(tableList.Select(p => p.Name));
                    }
                    else if (field == TableManholesField.ManholesX)
                    {
                        result.Add(tableList.Select(p => p.X));
                    }
                    else if (field == TableManholesField.ManholesY)
                    {
                        result.Add(tableList.Select(p => p.Y));
                    }
                    else if (field == TableManholesField.ManholesStation)
                    {
                        result.Add(tableList.Select(p => p.Station));
                    }
                    else if (field == TableManholesField.ManholesElevation)
                    {
                        result.Add(tableList.Select(p => p.Elevation));
                    }
                    else if (field == TableManholesField.InvertLevel)
                    {
                        result.Add(tableList.Select(p => p.InvertLevel));
                    }
                    else if (field == TableManholesField.Drope)
                    {
                        result.Add(tableList.Select(p => p.Drope));
                    }
                    else if (field == TableManholesField.Slope)
                    {
                        result.Add(tableList.Select(p => p.Slope));
                    }
                    else if (field == TableManholesField.Diameter)
                    {
                        result.Add(tableList.Select(p => p.Diameter));
                    }
                    else if (field == TableManholesField.Size)
                    {
                        result.Add(tableList.Select(p => p.Size));
                    }
                    else if (field == TableManholesField.Pop)
                    {
                        result.Add(tableList.Select(p => p.Pop));
                    }
                    else if (field == TableManholesField.Height)
                    {
                        result.Add(tableList.Select(p => p.Height));
                    }

                    else if (field == TableManholesField.Ip)
                    {
                        result.Add(tableList.Select(p => p.Ip));
                    }

                    else if (field == TableManholesField.ManholesCoordinate)
                    {
                        result.Add(tableList.Select(p => p.CoordinateName));
                    }

                    else if (field == TableManholesField.Ground)
                    {
                        result.Add(tableList.Select(p => p.Ground));
                    }
                    else if (field == TableManholesField.Shape)
                    {
                        result.Add(tableList.Select(p => p.Shape));
                    }
                    else if (field == TableManholesField.InverLevel2)
                    {
                        result.Add(tableList.Select(p => p.InverLevel2));
                    }
                    else if (field == TableManholesField.Type)
                    {
                        result.Add(tableList.Select(p => p.Type));
                    }
                    else if (field == TableManholesField.Discharge)
                    {
                        result.Add(tableList.Select(p => p.Discharge));
                    }
                    else if (field == TableManholesField.WallThick)
                    {
                        result.Add(tableList.Select(p => p.WallThick));
                    }
                    else if (field == TableManholesField.Receptor)
                    {
                        result.Add(tableList.Select(p => p.Receptor));
                    }
                    else if (field == TableManholesField.ProfileSize)
                    {
                        result.Add(tableList.Select(p => p.ProfileSize));
                    }
                    else if (field == TableManholesField.ManholesMaterial)
                    {
                        result.Add(tableList.Select(p => p.Material));
                    }
                    else if (field == TableManholesField.ManholesIl)
                    {
                        result.Add(tableList.Select(p => p.ManholesIl));
                    }
                }
                // A null fields list makes the foreach throw, and that exception is turned into
                // the null return below.
                return result;
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
