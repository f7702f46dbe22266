using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml.Linq;
using IfcDabaBase;
using Mono.Data.Sqlite;
using Xunit;

namespace IfcExport.Tests
{
    public class IfcExportTests
    {
        static readonly string[] ManholeColumns = { "pipes_id", "manholes_id", "manholes_name", "manholes_x", "manholes_y", "manholes_st", "manholes_ele", "il_lt", "il_rt", "slope", "diameter", "size", "pop", "height", "ip", "manholes_coor", "ground", "shape", "il2", "Type", "Discharge", "wall_thick", "receptor", "profile_size", "manholes_material", "manhole_IL", "azimut", "angleRotate" };

        /// <summary>A project base path with a .pip (one sewage pipeline, manholes given out of station order) and, if asked, a surface.</summary>
        static string MakeProject(bool surface = true, int triangles = 3)
        {
            string dir = Path.Combine(Path.GetTempPath(), "ifc" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string project = Path.Combine(dir, "site");
            using (var db = new SqliteConnection("Data Source=" + project + ".pip"))
            {
                db.Open();
                Exec(db, "CREATE TABLE pipes_list (pipes_id INTEGER, pipes_name TEXT, pipes_elevation REAL, first_number INTEGER, UpdateFlag INTEGER, pipes_type INTEGER, pipes_profile TEXT, MHpref TEXT, Smooth INTEGER, MHprefNew INTEGER)");
                Exec(db, "CREATE TABLE manholes (" + string.Join(", ", ManholeColumns) + ")");
                Exec(db, "INSERT INTO pipes_list (pipes_id, pipes_name, pipes_type) VALUES (@p0, @p1, @p2)", 1, "P1", 0);
                string insert = "INSERT INTO manholes (pipes_id, manholes_id, manholes_name, manholes_x, manholes_y, manholes_st, il_lt, il_rt, slope, diameter, size, height, ground, Type, wall_thick, manholes_material, manhole_IL, azimut, angleRotate)"
                    + " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18)";
                Exec(db, insert, 1, 1, "M2", 1000.0, 2040.0, 50.0, "99.5", "0.2", 1.0, 0.3, "*140", 2.5, 102.0, "Sewer", 0.02, "PVC", "99", "", "");
                Exec(db, insert, 1, 2, "M1", 1000.0, 2000.0, 0.0, "100", "0.5", null, null, "140/160", 2.0, 102.0, "Sewer", null, null, "", "0.5", "0");
            }
            if (surface)
            {
                File.WriteAllLines(project + ".tco", new[] { "T1 1000 2000 40", "T2 1010 2000 41" });
                File.WriteAllLines(project + ".cor", new[] { "1000 2000 500", "1010 2000 600", "1010 2010 700", "1000 2010 800" });
                File.WriteAllLines(project + ".tri", new[] { "0 1 2", "0 2 3", "1 2 3" }.Take(triangles));
            }
            return project;
        }

        static void Exec(SqliteConnection db, string sql, params object[] values)
        {
            using (var cmd = db.CreateCommand())
            {
                cmd.CommandText = sql;
                for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>Runs an export and answers its file dialog as a user would: types the name and presses Save, or presses Cancel when fileName is null.</summary>
        static bool Answer(string fileName, Func<bool> export, out bool dialogShown)
        {
            bool shown = false;
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal);
                if (dialog == null) return;
                timer.Stop();
                shown = true;
                var controls = dialog.Controls.Cast<Control>();
                if (fileName != null)
                    controls.OfType<ComboBox>().First(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle == ComboBoxStyle.DropDown).Text = fileName;
                controls.OfType<Button>().First(b => b.Text == (fileName != null ? "Save" : "Cancel")).PerformClick();
            };
            timer.Start();
            try { return export(); }
            finally { timer.Dispose(); dialogShown = shown; }
        }

        static TreeView Tree(ctlIfcExport control) => control.Controls.OfType<TreeView>().Single();

        [Fact]
        public void ExportToIfc_writes_the_checked_pipelines_and_surface_as_well_formed_ifc()
        {
            string project = MakeProject();
            using (var db = new SqliteConnection("Data Source=" + project + ".pip"))
            {
                db.Open();
                Exec(db, "UPDATE pipes_list SET pipes_name = @p0", @"P'1\A");
                Exec(db, "UPDATE manholes SET manholes_name = @p0 WHERE manholes_name = 'M1'", "M'1");
            }
            var control = new ctlIfcExport();
            control.Init(project);
            string ifc = Path.Combine(Path.GetDirectoryName(project), "out.ifc");
            var message = ResultMessageId.None;

            Assert.True(Answer(ifc, () => control.ExportToIfc(ref message), out bool shown));

            string[] lines = File.ReadAllLines(ifc);
            Assert.Equal("ISO-10303-21;", lines[0]);
            Assert.Equal("END-ISO-10303-21;", lines.Last());
            var entities = lines.Where(l => l.StartsWith("#")).ToList();
            var ids = entities.Select(l => Regex.Match(l, @"^#(\d+)\s*=\s*IFC[A-Z0-9]+\(.*\);$").Groups[1].Value).ToList();
            Assert.DoesNotContain("", ids);
            Assert.Equal(ids.Count, ids.Distinct().Count());
            foreach (string line in entities)
            {
                string body = Regex.Replace(line.Substring(line.IndexOf('=') + 1), "'[^']*'", "''");
                Assert.Equal(body.Count(c => c == '('), body.Count(c => c == ')'));
                Assert.DoesNotMatch(@"[(,]\s*[,)]", body);
                foreach (Match reference in Regex.Matches(body, @"#(\d+)")) Assert.Contains(reference.Groups[1].Value, ids);
            }
            // A quote or a backslash in a name is doubled, as ISO 10303-21 writes them inside a string.
            Assert.Contains(lines, l => l.Contains(@"'Pipeline P''1\\A','Pipeline - Sewage'"));
            Assert.Contains(lines, l => l.Contains("'M''1','Manhole'"));
            Assert.Contains(lines, l => l.Contains("IFCLABEL('M''1')"));
            Assert.Equal(4, lines.Count(l => l.Contains("IFCBUILDINGELEMENTPROXY("))); // the pipe, two manholes, the surface
            // The pipe runs due north: its first ring lies 0.15 around M1's (1000, 2000, 100.5).
            var ring = lines.SkipWhile(l => !l.Contains("'Pipe segment'")).Where(l => l.Contains("IFCCARTESIANPOINT")).Take(24)
                .Select(l => Regex.Match(l, @"\(\((.*)\)\)").Groups[1].Value.Split(',').Select(double.Parse).ToArray());
            Assert.All(ring, p => Assert.Equal(0.15, Math.Sqrt(Math.Pow(p[0] - 1000, 2) + Math.Pow(p[1] - 2000, 2) + Math.Pow(p[2] - 100.5, 2)), 2));
            Assert.Contains(lines, l => l.Contains("'Surface','Surface'"));
        }

        [Fact]
        public void ExportToIfc_writes_a_two_size_manhole_with_no_height_ground_or_bottom()
        {
            string project = MakeProject();
            using (var db = new SqliteConnection("Data Source=" + project + ".pip"))
            {
                db.Open();
                Exec(db, "UPDATE manholes SET height = NULL, ground = NULL, il_lt = NULL, manhole_IL = '' WHERE manholes_name = @p0", "M1");
            }
            var control = new ctlIfcExport();
            control.Init(project);
            string ifc = Path.Combine(Path.GetDirectoryName(project), "out.ifc");
            var message = ResultMessageId.None;

            Assert.True(Answer(ifc, () => control.ExportToIfc(ref message), out bool shown));

            Assert.Equal(4, File.ReadAllLines(ifc).Count(l => l.Contains("IFCBUILDINGELEMENTPROXY(")));
        }

        [Fact]
        public void ExportToLandXML_writes_the_checked_surface()
        {
            string project = MakeProject();
            var control = new ctlIfcExport();
            control.Init(project);
            string xml = Path.Combine(Path.GetDirectoryName(project), "out.xml");
            var message = ResultMessageId.None;

            Assert.True(Answer(xml, () => control.ExportToLandXML(ref message), out bool shown));

            XNamespace ns = "http://www.landxml.org/schema/LandXML-1.0";
            var doc = XDocument.Load(xml);
            var points = doc.Descendants(ns + "P").Select(p => p.Value).ToList();
            Assert.Equal(new[] { "2000 1000 295", "2000 1010 296", "2010 1010 297", "2010 1000 298" }, points);
            Assert.Equal(new[] { "0 1 2", "0 2 3", "1 2 3" }, doc.Descendants(ns + "F").Select(f => f.Value));
        }

        [Fact]
        public void ExportToLandXML_without_surface_files_reports_them_missing_and_opens_no_dialog()
        {
            var control = new ctlIfcExport();
            control.Init(MakeProject(surface: false));
            var message = ResultMessageId.None;

            Assert.False(Answer(null, () => control.ExportToLandXML(ref message), out bool shown));
            Assert.False(shown);
            Assert.Equal(ResultMessageId.SurfaceFilesDontExist, message);
        }

        [Fact]
        public void ExportToIfc_cancelled_in_the_dialog_writes_nothing()
        {
            string project = MakeProject();
            var control = new ctlIfcExport();
            control.Init(project);
            var message = ResultMessageId.None;

            Assert.False(Answer(null, () => control.ExportToIfc(ref message), out bool shown));
            Assert.True(shown);
            Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(project), "*.ifc"));
        }

        [Fact]
        public void Init_lists_pipelines_under_their_type_drops_empty_types_and_unchecks_a_surface_of_too_few_triangles()
        {
            var control = new ctlIfcExport();
            control.Init(MakeProject(triangles: 2));
            var roots = Tree(control).Nodes;

            Assert.Equal("Chk-False.png", roots[0].StateImageKey);
            Assert.Equal(new[] { "Sewage" }, roots[1].Nodes.Cast<TreeNode>().Select(n => n.Text));
            Assert.Equal("P1", roots[1].Nodes[0].Nodes[0].Text);
            Assert.Equal("Chk-True.png", roots[1].Nodes[0].Nodes[0].StateImageKey);
        }

        [Fact]
        public void GetPipelineItems_joins_neighbouring_manholes_in_station_order_by_pipes()
        {
            PipelineItem line = new IfcDBItems().GetPipelineItems(MakeProject(surface: false) + ".pip").Single();

            Assert.Equal(PipelineType.Sewage, line.Type);
            Assert.Equal(new[] { "M1", "M2" }, line.Manholes.Select(m => m.Name));
            Assert.Equal(new[] { "100", "99" }, line.Manholes.Select(m => m.Z));
            Pipe pipe = line.Pipes.Single();
            Assert.Equal(("1000", "2000", "100.5"), (pipe.LocationBegin.X, pipe.LocationBegin.Y, pipe.LocationBegin.Z));
            Assert.Equal(("1000", "2040", "99.5"), (pipe.LocationEnd.X, pipe.LocationEnd.Y, pipe.LocationEnd.Z));
            Assert.Equal(("50", "0.3", "1", "PVC"), (pipe.Length, pipe.Diameter, pipe.Slope, pipe.Material));
        }
    }
}
