using System;
using System.Collections.Generic;
using System.Linq;
using Mono.Data.Sqlite;

namespace IfcDabaBase
{
    /// <summary>
    /// The pipes_type of pipes_list: 0 sewage, 1 drainage, 2 water supply, 3 cables.
    /// </summary>
    public enum PipelineType
    {
        Sewage,
        Drainage,
        WaterSupply,
        Cables
    }

    /// <summary>
    /// One pipeline of the .pip database: its manholes in station order and the pipes between
    /// neighbouring manholes.
    /// </summary>
    public class PipelineItem
    {
        public string Id { get; set; }
        public string Name { get; set; }
        public PipelineType Type { get; set; }
        public List<Pipe> Pipes { get; set; } = new List<Pipe>();
        public List<Manhole> Manholes { get; set; } = new List<Manhole>();
    }

    /// <summary>
    /// The pipe from one manhole to the next. Its diameter, slope, wall thickness and material are
    /// those of the downstream manhole's row; it starts at the upstream invert plus that
    /// manhole's drop (il_rt) and ends at the downstream invert. Values are text as read.
    /// </summary>
    public class Pipe
    {
        public string Diameter { get; set; }
        public string Length { get; set; }
        public string Material { get; set; }
        public string Slope { get; set; }
        public string WallThick { get; set; }
        public CoorXYZ LocationBegin { get; set; }
        public CoorXYZ LocationEnd { get; set; }
    }

    /// <summary>
    /// One manhole row. Z is its bottom: manhole_IL when given, otherwise the invert level.
    /// </summary>
    public class Manhole
    {
        public string Id { get; set; }
        public string Name { get; set; }
        public string Type { get; set; }
        public string Size { get; set; }
        public string Height { get; set; }
        public string Ground { get; set; }
        public string InvertLevel { get; set; }
        public string Station { get; set; }
        public string X { get; set; }
        public string Y { get; set; }
        public string Z { get; set; }
        public string Azimut { get; set; }
        public string AngleRotate { get; set; }
    }

    /// <summary>
    /// Reads the pipelines of a project's .pip database (an SQLite file).
    /// </summary>
    public class IfcDBItems
    {
        public List<PipelineItem> GetPipelineItems(string pipFilePath)
        {
            var connection = new SqliteConnection("Data Source=" + pipFilePath);
            var pipesList = new DBTablePipelinesPipesList(connection);
            var manholes = new DBTablePipelinesManholes(connection);
            var items = new List<PipelineItem>();
            foreach (string id in pipesList.Select(TablePipesListField.PipesId))
            {
                PipesListItem line = pipesList.Find(TablePipesListField.PipesId, id);
                int type;
                int.TryParse(line.Type, out type);
                var item = new PipelineItem { Id = id, Name = line.Name, Type = (PipelineType)type };
                List<PipelineManholeItem> rows = manholes.Find(TableManholesField.PipesId, id).OrderBy(m => Number(m.Station)).ToList();
                for (int i = 0; i < rows.Count; i++)
                {
                    PipelineManholeItem m = rows[i];
                    item.Manholes.Add(new Manhole
                    {
                        Id = m.Id, Name = m.Name, Type = m.Type, Size = m.Size, Height = m.Height, Ground = m.Ground,
                        InvertLevel = m.InvertLevel, Station = m.Station, X = m.X, Y = m.Y, Azimut = m.Azimut, AngleRotate = m.AngleRotate,
                        Z = m.ManholesIl != "" ? m.ManholesIl : m.InvertLevel
                    });
                    if (i == 0) continue;
                    PipelineManholeItem up = rows[i - 1];
                    item.Pipes.Add(new Pipe
                    {
                        Diameter = m.Diameter, Slope = m.Slope, WallThick = m.WallThick, Material = m.Material,
                        Length = (Number(m.Station) - Number(up.Station)).ToString(),
                        LocationBegin = new CoorXYZ { X = up.X, Y = up.Y, Z = (Number(up.InvertLevel) + Number(up.Drope)).ToString() },
                        LocationEnd = new CoorXYZ { X = m.X, Y = m.Y, Z = m.InvertLevel }
                    });
                }
                items.Add(item);
            }
            return items;
        }

        private static double Number(string text)
        {
            return text == "" ? 0 : Convert.ToDouble(text);
        }
    }
}
