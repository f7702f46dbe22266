using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows.Forms;
using AcadStub;
using Xunit;

namespace AutoCADControl.Tests
{
    public class CtlAutoCADTests
    {
        private static ctlAutoCAD Shown()
        {
            var ctl = new ctlAutoCAD();
            var form = new Form();
            form.Controls.Add(ctl);
            form.Show();
            return ctl;
        }

        [Theory]
        [InlineData("2022", typeof(AcadApplication241))]
        [InlineData("4024", typeof(ZwcadApplication2024))]
        public void StartAutoCAD_starts_the_cad_embeds_it_and_AcadClose_closes_it(string version, Type cad)
        {
            var ctl = Shown();
            int handle = 0;
            Assert.True(ctl.StartAutoCAD(version, ref handle));
            AcadApplication app = ctl.AcadApp;
            Assert.IsType(cad, app);
            Assert.True(app.Visible);
            Assert.Equal(app.HWND, handle);
            Assert.Equal(1, app.ActiveDocument.GetVariable("SDI"));
            ctl.AcadClose();
            Assert.Null(ctl.AcadApp);
            Assert.False(app.Visible);
            Assert.Equal(0, app.Documents.count);
        }

        [Fact]
        public void StartAutoCAD_of_bricscad_sets_up_its_own_application()
        {
            var ctl = Shown();
            int handle = 0;
            Assert.True(ctl.StartAutoCAD("acad3018", ref handle));
            Assert.IsType<BricscadApplication>(ctl.IcadApp);
            Assert.Equal(1, ctl.IcadDoc.GetVariable("tilemode"));
        }

        [Fact]
        public void StartAutoCADPipelines_starts_a_second_instance()
        {
            var ctl = Shown();
            System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            Task<bool> started = ctl.StartAutoCADPipelines("4022", 12345);
            while (!started.IsCompleted) Application.DoEvents();
            Assert.True(started.Result);
            Assert.IsType<ZwcadApplication2022>(ctl.AcadApp);
            Assert.NotEqual(12345, ctl.Acad_Handle);
            Assert.True(ctl.AcadApp.Visible);
            ctl.AcadClose();
        }

        private static ctlAutoCAD Started()
        {
            var ctl = Shown();
            int handle = 0;
            Assert.True(ctl.StartAutoCAD("2024", ref handle));
            return ctl;
        }

        [Fact]
        public void Layers_are_made_when_missing_coloured_unless_minus_one_and_unlocked()
        {
            var ctl = Started();
            Document doc = ctl.AcadApp.ActiveDocument;
            ctl.SetActiveLayer("Pipes", 3);
            Assert.Equal("Pipes", doc.ActiveLayer.Name);
            Assert.Equal(3, doc.ActiveLayer.Color);
            doc.ActiveLayer.Lock = true;
            ctl.SetActiveLayer("Pipes");
            Assert.Equal(3, doc.Layers.Item("Pipes").Color);
            Assert.False(doc.Layers.Item("Pipes").Lock);
            ctl.SetCurrentLayer("Roads", 5);
            Assert.Equal(5, doc.ActiveLayer.Color);
            Assert.Equal(3, doc.Layers.count);
        }

        [Fact]
        public void GetSelectionObject_keeps_only_lines_with_their_layer_and_ends()
        {
            var ctl = Started();
            Document doc = ctl.AcadApp.ActiveDocument;
            doc.ModelSpace.AddLine(new double[] { 1, 2, 3 }, new double[] { 4, 5, 6 });
            doc.ModelSpace.AddLightWeightPolyline(new double[] { 0, 0, 9, 9 });
            var names = new List<string>(); var coords = new List<double[]>(); var layers = new List<string>(); var explode = new List<float>();
            ctl.GetSelectionObject(new double[3], new double[3], new short[] { 8 }, new object[] { "0" }, ref names, ref coords, ref layers, ref explode);
            Assert.Equal(new[] { "AcDbLine" }, names);
            Assert.Equal(new double[] { 1, 2, 3, 4, 5, 6 }, coords[0]);
            Assert.Equal(new[] { "0" }, layers);
            Assert.Single(explode);
        }

        [Fact]
        public void GetPoint_gives_the_pick_and_null_when_the_user_presses_Esc()
        {
            var ctl = Started();
            Input.Clear();
            Input.Add(new double[] { 7, 8 });
            Assert.Equal(new double[] { 7, 8, 0 }, (double[])ctl.GetPoint(null, "Pick:"));
            Assert.Null(ctl.GetPoint(new double[3], "Again:"));
            Assert.Equal(new[] { "Pick:", "Again:" }, Input.Prompts);
        }

        [Fact]
        public void OpenDocument_gives_null_for_a_missing_file_and_opens_a_saved_one()
        {
            var ctl = Started();
            Assert.Null(ctl.OpenDocument("/nonexistent/none.dwg"));
            Document doc = ctl.AcadApp.ActiveDocument;
            doc.ModelSpace.AddLine(new double[3], new double[] { 1, 1, 0 });
            string file = System.IO.Path.GetTempFileName();
            doc.SaveAs(file);
            Document opened = (Document)ctl.OpenDocument(file);
            Assert.Equal("AcDbLine", opened.ModelSpace.Item(0).EntityName);
        }

        [Fact]
        public void UtilityGetEntity_gives_the_picked_entity_and_point()
        {
            var ctl = Started();
            Entity line = ctl.AcadApp.ActiveDocument.ModelSpace.AddLine(new double[3], new double[] { 10, 0, 0 });
            Input.Clear();
            Input.Add(new double[] { 4, 1 });
            object picked = null, point = null;
            ctl.UtilityGetEntity("Pick:", ref picked, ref point);
            Assert.Same(line, picked);
            Assert.Equal(new double[] { 4, 1, 0 }, (double[])point);
        }
    }
}
