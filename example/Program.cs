/*
 * Runs the plug-ins from the command line. FindPlugins collects plug-in classes from the
 * assemblies next to the executable, and Make creates each one, hands it the shared Host and
 * writes its error and message events to the console. Main then runs the command named by the
 * first argument. The excel, export and transform commands read comma-separated point files
 * through ReadLines and Number. Exit code 0 means the command ran, 2 means the arguments matched
 * no command, and 1 means an exception was caught and its message written to standard error.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using norrarix.Interfaces;
using norrarix.Interfaces.Help.SimEntities;
using norrarix.Measurements.Plugin;
using norrarix.Measurements.SimTrans;
using norrarix.Plugins;
using norrarix.Tools;
using norrarix.UI;

namespace norrarix.Example
{
    /// <summary>
    /// The host that the plug-ins are handed on Initialize.
    /// </summary>
    public class Host : Measurements.Plugin.IHost, Plugins.IHost
    {
    }

    public static class Program
    {
        /// <summary>
        /// Every plug-in that Make creates is initialized with this one host object, which has no
        /// members of its own.
        /// </summary>
        private static readonly Host TheHost = new Host();

        private const string Usage = @"usage: norrarix.Example.exe                       lists the plug-ins found
       norrarix.Example.exe convert <class> <file>   converts a total station file
       norrarix.Example.exe import <class>           imports points from AutoCAD (drawing: ACAD_DRAWING)
       norrarix.Example.exe excel <file>             sends points (code,x,y,z) to Excel and reads them back
       norrarix.Example.exe export <class> <file>    exports WGS84 points (code,lat,lon,height,description)
       norrarix.Example.exe transform <file>         transforms points (code,x,y,z) in the dialog
       norrarix.Example.exe dxf                      shows the DXF preferences
       norrarix.Example.exe numeric                  shows a numeric text box";

        /// <summary>
        /// The plug-in classes in the assemblies of this program's folder.
        /// </summary>
        public static List<Type> FindPlugins()
        {
            var found = new List<Type>();
            var folder = AppDomain.CurrentDomain.BaseDirectory;
            foreach (var file in Directory.GetFiles(folder, "*.dll").Concat(Directory.GetFiles(folder, "*.exe")))
            {
                Type[] types;
                try
                {
                    types = Assembly.LoadFrom(file).GetTypes();
                }
                catch (ReflectionTypeLoadException ex)
                {
                    // When only some types fail to load, the exception still carries the ones that
                    // loaded, with nulls in place of the failed ones, so that file's usable
                    // plug-ins are kept.
                    types = ex.Types.Where(t => t != null).ToArray();
                }
                catch (Exception)
                {
                    continue;
                }
                // Only concrete classes are kept because Make has to instantiate them. A class
                // that implements several of the three interfaces is still added only once per
                // file.
                found.AddRange(types.Where(t => t.IsClass && !t.IsAbstract &&
                    (typeof(ITotalStationPlugin).IsAssignableFrom(t) || typeof(IPFImport).IsAssignableFrom(t) || typeof(IWCExport).IsAssignableFrom(t))));
            }
            // Types with the same full name, such as one type reached through two copies of an
            // assembly, are reduced to the first one found. The result is sorted by short name,
            // which is the order of the listing and of the search in Load.
            return found.GroupBy(t => t.FullName).Select(g => g.First()).OrderBy(t => t.Name).ToList();
        }

        /// <summary>
        /// Makes the plug-in of that class name, hands it the host and prints its events.
        /// </summary>
        public static object Load(string className)
        {
            // Either the short or the full name matches. If two plug-ins share a short name, the
            // first in name order wins, so the other can only be reached by its full name.
            var type = FindPlugins().FirstOrDefault(t => t.Name == className || t.FullName == className);
            if (type == null) throw new ArgumentException("No plug-in class " + className);
            return Make(type);
        }

        private static object Make(Type type)
        {
            var plugin = Activator.CreateInstance(type);
            // The three checks are independent, so a class implementing several interfaces is
            // initialized once per interface and gets console handlers for each set of events.
            if (plugin is ITotalStationPlugin converter)
            {
                converter.Initialize(TheHost);
                converter.ErrorOccuredInFile += msg => Console.WriteLine("Error: " + msg);
                converter.Message += msg => Console.WriteLine("Message: " + msg);
            }
            if (plugin is IPFImport importer)
            {
                importer.Initialize(TheHost);
                importer.ErrorOccured += msg => Console.WriteLine("Error: " + msg);
                importer.Message += msg => Console.WriteLine("Message: " + msg);
            }
            if (plugin is IWCExport exporter)
            {
                exporter.Initialize(TheHost);
                exporter.ErrorOccured += msg => Console.WriteLine("Error: " + msg);
                exporter.Message += msg => Console.WriteLine("Message: " + msg);
            }
            return plugin;
        }

        [STAThread]
        public static int Main(string[] args)
        {
            try
            {
                // Each case also checks the argument count. A known command with the wrong count
                // falls through to default, which prints the usage and returns 2.
                switch (args.FirstOrDefault())
                {
                    case "convert" when args.Length == 3:
                        // The cast throws InvalidCastException when the named class is not a
                        // converter. GetFullPath resolves a relative name against the current
                        // directory before the plug-in sees it.
                        Print(((ITotalStationPlugin)Load(args[1])).Convert(Path.GetFullPath(args[2])));
                        return 0;
                    case "import" when args.Length == 2:
                        var imported = ((IPFImport)Load(args[1])).Import();
                        if (imported != null) imported.ForEach(Print);
                        return 0;
                    case "excel" when args.Length == 2:
                        Excel(ReadPoints(args[1]));
                        return 0;
                    // Each line needs code, latitude, longitude and height, and an optional fifth
                    // field becomes the description. A line with fewer than four fields throws,
                    // which ends with exit code 1.
                    case "export" when args.Length == 3:
                        ((IWCExport)Load(args[1])).Export(ReadLines(args[2])
                            .Select(f => (ISimWorldCord)new SimWorldCord(f[0], Number(f[1]), Number(f[2]), Number(f[3]), f.Length > 4 ? f[4] : ""))
                            .ToList());
                        return 0;
                    case "transform" when args.Length == 2:
                        var dialog = new dlgApp { Points = ReadPoints(args[1]) };
                        Console.WriteLine(dialog.ShowDialog());
                        if (dialog.Results != null) dialog.Results.ForEach(Print);
                        return 0;
                    case "dxf" when args.Length == 1:
                        var dxf = new frmDXFProperties();
                        // Values are printed only on OK. DeclaredOnly limits them to properties
                        // declared by frmDXFProperties itself, leaving out everything inherited
                        // from Form.
                        if (dxf.ShowDialog() == DialogResult.OK)
                            foreach (var p in typeof(frmDXFProperties).GetProperties(BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly))
                                Console.WriteLine(p.Name + " = " + p.GetValue(dxf));
                        return 0;
                    case "numeric" when args.Length == 1:
                        var box = new RBNumericTextBox { Dock = DockStyle.Top };
                        var form = new Form { Text = "RBNumericTextBox" };
                        form.Controls.Add(box);
                        var ok = new Button { Text = "OK", Dock = DockStyle.Bottom };
                        ok.Click += (s, e) => form.Close();
                        form.Controls.Add(ok);
                        // FormClosed runs whether the form is closed by the button or by the
                        // window frame, so the value is printed either way.
                        form.FormClosed += (s, e) => Console.WriteLine("NumericValue = " + box.NumericValue);
                        Application.Run(form);
                        return 0;
                    // With no arguments FirstOrDefault returns null. Describe then goes through
                    // Make, so every listed plug-in is also initialized.
                    case null:
                        Console.WriteLine(Usage);
                        foreach (var t in FindPlugins()) Describe(t);
                        return 0;
                    default:
                        Console.WriteLine(Usage);
                        return 2;
                }
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex.Message);
                return 1;
            }
        }

        private static void Describe(Type type)
        {
            var plugin = Make(type);
            Console.WriteLine();
            Console.WriteLine(type.Name);
            if (plugin is ITotalStationPlugin c)
                Console.WriteLine("  converter: " + c.FormatName + " | " + c.TotalStationName + " | " + c.Version + " | " + c.Author + " | " + string.Join("; ", c.FileExtensions));
            if (plugin is IPFImport i)
                Console.WriteLine("  importer: " + i.SourceName + " | " + i.Description + " | " + i.Version);
            if (plugin is IWCExport e)
                Console.WriteLine("  exporter: " + e.TargetName + " | " + e.Description + " | " + e.Version);
        }

        private static void Print(ISimFJ fj)
        {
            foreach (var setup in fj.Setups)
            {
                Console.WriteLine("Setup " + setup.Name + " StationCode=" + setup.StationCode + " InstrumentHeight_InMeters=" + setup.InstrumentHeight_InMeters);
                foreach (var m in setup.Measurements)
                    Console.WriteLine("  " + m.Code + " HA_InRad=" + m.HA_InRad + " VA_InRad=" + m.VA_InRad + " SD_InMeters=" + m.SD_InMeters + " TH_InMeters=" + m.TH_InMeters + " Description=" + m.Description);
            }
            fj.KnownPoints.ForEach(Print);
        }

        private static void Print(ISimPoint p)
        {
            Console.WriteLine("Point " + p.Code + " X=" + p.X + " Y=" + p.Y + " Z=" + p.Z + " Description=" + p.Description);
        }

        /// <summary>
        /// Headers go to row 1 and points are sent from row 2. The same points.Count rows are then
        /// read back, first through this bridge and again through a second one that connects to an
        /// existing workbook.
        /// </summary>
        private static void Excel(List<ISimPoint> points)
        {
            var bridge = NewBridge();
            // Captions are bound to columns by index, so 'A' + 0 gives A for Code and so on up to
            // D for Z, matching the data cells of NewBridge.
            bridge.TitleCells.Captions.AddRange(new[] { "Code", "X", "Y", "Z" }.Select((t, i) => new CYROVIKCaption(((char)('A' + i)).ToString(), t) { IsBold = true }));
            Console.WriteLine("ConnectToNew: " + bridge.ConnectToNew());
            Console.WriteLine("SetHeaders: " + bridge.SetHeaders(1));
            Console.WriteLine("Send: " + bridge.Send(points, 2));
            bridge.Collect<SimPoint>(2, true, points.Count).ForEach(Print);
            var second = NewBridge();
            Console.WriteLine("ConnectToExisting: " + second.ConnectToExisting());
            second.Collect<SimPoint>(2, true, points.Count).ForEach(Print);
        }

        /// <summary>
        /// Column A maps to Code as text, and columns B, C and D map to X, Y and Z as numbers shown
        /// with three decimals. A name such as "B X" is split at the space into column letter and
        /// field name.
        /// </summary>
        private static BrideZo NewBridge()
        {
            var bridge = new BrideZo("Points");
            bridge.XLMessage += (title, details, success) => Console.WriteLine("XLMessage: " + title + " - " + details + " (" + success + ")");
            bridge.DataCells.Cells.Add(new CYROVIKCell("A", "Code") { ValueType = ExcelDataSchemaType.OfString });
            foreach (var c in new[] { "B X", "C Y", "D Z" }.Select(s => s.Split(' ')))
                bridge.DataCells.Cells.Add(new CYROVIKCell(c[0], c[1]) { ValueType = ExcelDataSchemaType.OfNumber, NumberFormat = "0.000" });
            return bridge;
        }

        private static List<string[]> ReadLines(string file)
        {
            // Whitespace-only lines are dropped, and the rest are split at every comma with
            // trimmed fields. There is no quoting, so a comma inside a description adds a field.
            return File.ReadAllLines(file).Where(l => l.Trim() != "").Select(l => l.Split(',').Select(f => f.Trim()).ToArray()).ToList();
        }

        private static List<ISimPoint> ReadPoints(string file)
        {
            return ReadLines(file).Select(f => (ISimPoint)new SimPoint { Code = f[0], X = Number(f[1]), Y = Number(f[2]), Z = Number(f[3]) }).ToList();
        }

        private static double Number(string s)
        {
            // The invariant culture makes the dot the decimal separator whatever the system
            // locale, so "12.5" always parses as twelve and a half.
            return double.Parse(s, CultureInfo.InvariantCulture);
        }
    }
}
