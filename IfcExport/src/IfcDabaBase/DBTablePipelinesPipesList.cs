/*
 * Reads the whole pipes_list table into memory once and serves column projections and id lookups
 * from that cached list. The constructor opens the supplied connection, loads every row, copies
 * each column as text into a PipesListItem, and closes the connection. Count, both Select
 * overloads and Find all read the same tableList, so the constructor must succeed first. No ORDER
 * BY is used, so the row order is whatever the database returns.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;

namespace IfcDabaBase
{
    /// <summary>
    /// One pipes_list row, with every column stored as text. DBNull values become empty strings
    /// through ToString.
    /// </summary>
    public class PipesListItem
    {
        public string Id { get; set; }
        public string Name { get; set; }
        public string Elevation { get; set; }
        public string FirstNumber { get; set; }
        public string UpdateFlag { get; set; }
        public string Type { get; set; }
        public string Profile { get; set; }
        public string MhPref { get; set; }
        public string Smooth { get; set; }
        public string MhPrefNew { get; set; }
    }

    public class DBTablePipelinesPipesList
    {
        /// <summary>
        /// Filled only by the constructor. Its order is the database's unspecified return order,
        /// which Select keeps across all the sequences it returns.
        /// </summary>
        private List<PipesListItem> tableList;

        public int Count
        {
            get { return tableList.Count; }
        }
        /// <summary>
        /// The connection must be closed on entry, and it is closed again after a successful load.
        /// Every column named in the mapping must exist, or the row indexer throws and the
        /// constructor rethrows.
        /// </summary>
        public DBTablePipelinesPipesList(DbConnection connection)
        {
            DataTable myDataTable = null;
            var strQuery = "SELECT * FROM pipes_list";

            

            try
            {
                connection.Open();
                myDataTable = new DataTable();
                tableList = new List<PipesListItem>();
                using (DbCommand Cmd = connection.CreateCommand())
                {
                    Cmd.CommandText = strQuery;
                    myDataTable.Load(Cmd.ExecuteReader());
                    foreach (DataRow dr in myDataTable.Rows)
                    {
                        var row = new PipesListItem
                        {
                            Id = dr["pipes_id"].ToString(),
                            Name = dr["pipes_name"].ToString(),
                            Elevation = dr["pipes_elevation"].ToString(),
                            FirstNumber = dr["first_number"].ToString(),
                            UpdateFlag = dr["UpdateFlag"].ToString(),
                            Type = dr["pipes_type"].ToString(),
                            Profile = dr["pipes_profile"].ToString(),
                            MhPref = dr["MHpref"].ToString(),
                            Smooth = dr["Smooth"].ToString(),
                            MhPrefNew = dr["MHprefNew"].ToString()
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
        /// Same contract as the manholes Select. For example, [PipesId, PipesName] returns two
        /// sequences of Count items each, and item i of both belongs to the same pipe. A field with
        /// no branch adds nothing, which shifts later entries, and a null list yields null through
        /// the catch.
        /// </summary>
        public List<IEnumerable<string>> Select(List<TablePipesListField> fields)
        {
            var result = new List<IEnumerable<string>>();
            try
            {
                foreach (var field in fields)
                {

                    if (field == TablePipesListField.PipesId)
                    {
                        result.Add(tableList.Select(p => p.Id));
                    }
                    else if (field == TablePipesListField.PipesName)
                    {
                        result.Add(tableList.Select(p => p.Name));
                    }
                    else if (field == TablePipesListField.PipesElevation)
                    {
                        result.Add(tableList.Select(p => p.Elevation));
                    }
                    else if (field == TablePipesListField.FirstNumber)
                    {
                        result.Add(tableList.Select(p => p.FirstNumber));
                    }
                    else if (field == TablePipesListField.UpdateFlag)
                    {
                        result.Add(tableList.Select(p => p.UpdateFlag));
                    }
                    else if (field == TablePipesListField.PipesType)
                    {
                        result.Add(tableList.Select(p => p.Type));
                    }
                    else if (field == TablePipesListField.PipesProfile)
                    {
                        result.Add(tableList.Select(p => p.Profile));
                    }
                    else if (field == TablePipesListField.MhPref)
                    {
                        result.Add(tableList.Select(p => p.MhPref));
                    }
                    else if (field == TablePipesListField.Smooth)
                    {
                        result.Add(tableList.Select(p => p.Smooth));
                    }
                    else if (field == TablePipesListField.MhPrefNew)
                    {
                        result.Add(tableList.Select(p => p.MhPrefNew));
                    }
                }

                return result;

            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Single-field form. It returns a deferred projection over the cached rows, or null for a
        /// field without a branch.
        /// </summary>
        public IEnumerable<string> Select(TablePipesListField field)
        {
            try
            {
                if (field == TablePipesListField.PipesId)
                {
                    return tableList.Select(p => p.Id);
                }

                if (field == TablePipesListField.PipesName)
                {
                    return tableList.Select(p => p.Name);
                }

                if (field == TablePipesListField.PipesElevation)
                {
                    return tableList.Select(p => p.Elevation);
                }

                if (field == TablePipesListField.FirstNumber)
                {
                    return tableList.Select(p => p.FirstNumber);
                }

                if (field == TablePipesListField.UpdateFlag)
                {
                    return tableList.Select(p => p.UpdateFlag);
                }

                if (field == TablePipesListField.PipesType)
                {
                    return tableList.Select(p => p.Type);
                }

                if (field == TablePipesListField.PipesProfile)
                {
                    return tableList.Select(p => p.Profile);
                }

                if (field == TablePipesListField.MhPref)
                {
                    return tableList.Select(p => p.MhPref);
                }

                if (field == TablePipesListField.Smooth)
                {
                    return tableList.Select(p => p.Smooth);
                }

                if (field == TablePipesListField.MhPrefNew)
                {
                    return tableList.Select(p => p.MhPrefNew);
                }

            }
            catch (Exception)
            {
                return null;
            }

            return null;
        }

        /// <summary>
        /// Looks up by PipesId only, and any other field returns null. List.Find returns the first
        /// row whose Id text equals value, or null when none matches. Because the query has no
        /// ordering, which row comes first among duplicate ids depends on the database's row order.
        /// </summary>
        public PipesListItem Find(TablePipesListField field, string value)
        {
            try
            {
                if (field.ToString() == "PipesId")
                {
                    return tableList.Find(p => p.Id == value );

                }

            }
            catch (Exception)
            {

                return null;
            }

            return null;
        }
    }
}
