/*
 * Exports world coordinates to a KML file through the KML_ExportLT exporter, choosing the file
 * name by filling in and confirming the save dialog from a timer. It checks the written placemarks
 * with LINQ to XML and the Message and ErrorOccured events.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using norrarix.Example;
using norrarix.Interfaces;
using norrarix.Interfaces.Help.SimEntities;
using norrarix.Plugins;
using Xunit;

namespace norrarix.Tests
{
    public class KmlExportTests
    {
        private readonly List<string> errors = new List<string>();
        private readonly List<string> messages = new List<string>();

        private IWCExport NewExporter()
        {
            var exporter = (IWCExport)Program.Load("KML_ExportLT");
            exporter.ErrorOccured += errors.Add;
            exporter.Message += messages.Add;
            return exporter;
        }

        [Fact]
        public void ExportWritesAPlacemarkPerPoint()
        {
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".kml");
            var exporter = NewExporter();
            Dialogs.Answering(dialog =>
            {
                var controls = Dialogs.All(dialog).ToList();
                // The file name is typed into the editable drop-down, the one combo box with
                // DropDown style.
                controls.OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = file;
                // The ampersand is stripped because it marks a mnemonic key in button text.
                controls.OfType<Button>().First(b => b.Text.Replace("&", "") == "Save").PerformClick();
            }, () =>
            {
                // a culture with a decimal comma
                var culture = Thread.CurrentThread.CurrentCulture;
                // German culture formats 23.25 as "23,25", so the coordinate check below fails if
                // the exporter formats numbers with the current culture.
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
                try
                {
                    exporter.Export(new List<ISimWorldCord>
                    {
                        new SimWorldCord("A", 37.5, 23.25, 100.5, "Mast"),
                        new SimWorldCord("B", 38, 24, 0, "IP")
                    });
                }
                finally
                {
                    Thread.CurrentThread.CurrentCulture = culture;
                }
                // Answering needs a result type, so the lambda returns a dummy value.
                return true;
            });

            Assert.Equal(new[] { "Successfully saved to " + file }, messages);
            XNamespace kml = "http://www.opengis.net/kml/2.2";
            var marks = XDocument.Load(file).Descendants(kml + "Placemark").ToList();
            Assert.Equal(new[] { "A", "B" }, marks.Select(m => m.Element(kml + "name").Value));
            Assert.Equal(new[] { "Mast", "IP" }, marks.Select(m => m.Element(kml + "description").Value));
            // The first two constructor values appear swapped, 23.25 before 37.5, followed by the
            // height, as KML orders longitude, latitude, altitude.
            Assert.Equal("23.25,37.5,100.5", marks[0].Descendants(kml + "coordinates").Single().Value);
            Assert.Empty(errors);
        }

        [Fact]
        public void NoPointsRaiseErrorOccured()
        {
            var exporter = NewExporter();
            // No dialog is answered here, so a dialog opened for null or empty input would block
            // the test.
            exporter.Export(null);
            exporter.Export(new List<ISimWorldCord>());
            // Exact texts, including the trailing space of the second message.
            Assert.Equal(new[] { "Point list does not exist", "Point list is empty " }, errors);
            Assert.Empty(messages);
        }
    }
}
