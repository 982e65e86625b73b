/*
 * Runs the two AutoCAD point importers against a drawing text file named by the ACAD_DRAWING
 * environment variable, which the AutoCAD document reads when a selection set selects on screen.
 * Dialogs the importer opens are answered from a queue of replies by a Windows Forms timer, and
 * the test checks the returned points and any ErrorOccured messages.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using norrarix.Example;
using norrarix.Measurements.SimTrans;
using norrarix.Plugins;
using Xunit;

namespace norrarix.Tests
{
    public class ImporterTests
    {
        private readonly List<string> errors = new List<string>();

        private List<ISimPoint> Import(string className, string drawing, params string[] answers)
        {
            // Sets a process-wide variable, which is why the test assembly disables parallel runs.
            Environment.SetEnvironmentVariable("ACAD_DRAWING", drawing == null ? null : ConverterTests.DataPath(drawing));
            var importer = (IPFImport)Program.Load(className);
            importer.ErrorOccured += errors.Add;
            var replies = new Queue<string>(answers);
            // Each timer tick answers every open form with the next reply, so the replies must be
            // in the order the dialogs appear.
            var points = Dialogs.Answering(form =>
            {
                // a null answer presses Cancel
                var reply = replies.Dequeue();
                if (reply != null) Dialogs.All(form).OfType<TextBox>().First().Text = reply;
                Dialogs.All(form).OfType<Button>().First(b => b.Text == (reply == null ? "Cancel" : "OK")).PerformClick();
            }, importer.Import);
            // Fails if fewer dialogs were shown than replies given.
            Assert.Empty(replies);
            return points;
        }

        [Fact]
        public void AutoCadPointImporterNumbersThePointEntities()
        {
            var points = Import("AutoCadPointImporter", "drawing.txt");
            Assert.Equal(new[] { "1", "2" }, points.Select(p => p.Code));
            Assert.Equal(new[] { 10.5, 20.25, 3 }, new[] { points[0].X, points[0].Y, points[0].Z });
            Assert.Equal(new[] { 11.0, 21, 4 }, new[] { points[1].X, points[1].Y, points[1].Z });
            Assert.Empty(errors);
        }

        [Fact]
        public void AcadBlockPointImporterTakesBlocksWithTheTagsAskedFor()
        {
            // Two dialogs are expected: the first answered with "nospace", the second with the
            // space-separated tags CODE and H.
            var points = Import("AcadBlockPointImporter", "drawing.txt", "nospace", "CODE H");
            Assert.Equal(new[] { "B1", "B2" }, points.Select(p => p.Code));
            Assert.Equal(new[] { 100, 200, 12.5 }, new[] { points[0].X, points[0].Y, points[0].Z });
            Assert.Equal(new[] { 120.0, 220, 0 }, new[] { points[1].X, points[1].Y, points[1].Z });
            Assert.Empty(errors);
        }

        [Fact]
        public void AcadBlockPointImporterStopsWhenTheTagsAreCancelled()
        {
            Assert.Empty(Import("AcadBlockPointImporter", "drawing.txt", "nospace", null));
            Assert.Empty(errors);
        }

        [Theory]
        [InlineData("AutoCadPointImporter")]
        [InlineData("AcadBlockPointImporter")]
        public void ImportIsInterruptedWhenTheDrawingCannotBeRead(string className)
        {
            // ReadAllLines throws for the missing drawing; the block importer first asks for tags,
            // so it needs one reply, and the point importer needs none.
            var points = Import(className, "missing.txt", className == "AutoCadPointImporter" ? new string[0] : new[] { "CODE H" });
            Assert.Empty(points);
            Assert.Equal(new[] { "Action Interrupted" }, errors);
        }
    }
}
