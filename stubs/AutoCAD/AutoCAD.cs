// Stand-in for AutoCAD, which is not on this machine: an application whose drawing is a text
// file named by the environment variable ACAD_DRAWING, one entity a line:
//   objectname,x,y,z[,TAG=text...]   e.g. AcDbPoint,10,20,5 or AcDbBlockReference,1,2,0,CODE=P1,H=4.5
// It has the members that the point importers call, under the names they use.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace AutoCAD
{
    [ProgId("AutoCAD.Application")]
    public class AcadApplication
    {
        public AcadApplication()
        {
            ActiveDocument = new AcadDocument();
            norrarix.Plugins.Interaction.Register("AutoCAD.Application", this);
        }

        public AcadDocument ActiveDocument { get; }

        public bool visible { get; set; }
    }

    public class AcadDocument
    {
        public AcadDocument()
        {
            SelectionSets = new AcadSelectionSets(this);
        }

        public AcadSelectionSets SelectionSets { get; }

        internal IEnumerable<AcadEntity> ReadEntities()
        {
            foreach (var line in File.ReadAllLines(Environment.GetEnvironmentVariable("ACAD_DRAWING")))
            {
                if (line.Trim() == "") continue;
                var fields = line.Split(',');
                var xyz = fields.Skip(1).Take(3).Select(f => double.Parse(f, CultureInfo.InvariantCulture)).ToArray();
                var atts = fields.Skip(4).Select(f => f.Split('='))
                    .Select(f => (object)new AcadAttribute { TagString = f[0].Trim(), TextString = f[1].Trim() }).ToArray();
                yield return new AcadEntity { objectname = fields[0].Trim(), coordinates = xyz, insertionPoint = xyz, GetAttributes = atts };
            }
        }
    }

    public class AcadSelectionSets
    {
        private readonly AcadDocument mDocument;
        private readonly Dictionary<string, AcadSelectionSet> mSets = new Dictionary<string, AcadSelectionSet>();

        internal AcadSelectionSets(AcadDocument document)
        {
            mDocument = document;
        }

        /// <summary>Fails for a set that does not exist.</summary>
        public AcadSelectionSet Item(string name)
        {
            return mSets[name];
        }

        public AcadSelectionSet Add(string name)
        {
            var set = new AcadSelectionSet(mDocument, () => mSets.Remove(name));
            mSets.Add(name, set);
            return set;
        }
    }

    public class AcadSelectionSet : IEnumerable
    {
        private readonly AcadDocument mDocument;
        private readonly Action mDelete;
        private readonly List<AcadEntity> mEntities = new List<AcadEntity>();

        internal AcadSelectionSet(AcadDocument document, Action delete)
        {
            mDocument = document;
            mDelete = delete;
        }

        /// <summary>Selects every entity of the drawing.</summary>
        public void SelectONSCREEN()
        {
            mEntities.AddRange(mDocument.ReadEntities());
        }

        public void Clear()
        {
            mEntities.Clear();
        }

        public void Delete()
        {
            mDelete();
        }

        public IEnumerator GetEnumerator()
        {
            return mEntities.GetEnumerator();
        }
    }

    public class AcadEntity
    {
        public string objectname { get; set; }
        public double[] coordinates { get; set; }
        public double[] insertionPoint { get; set; }
        public object[] GetAttributes { get; set; }
    }

    public class AcadAttribute
    {
        public string TagString { get; set; }
        public string TextString { get; set; }
    }
}

namespace norrarix.Plugins
{
    /// <summary>
    /// Stand-in for Interaction.GetObject without a path, which fails under Mono since there is no
    /// COM: it returns the stand-in application already running in this process for that class,
    /// else starts one as CreateObject does. The importers bind to it by name, since a type of
    /// their own namespace comes before the imported Microsoft.VisualBasic.Interaction.
    /// </summary>
    public static class Interaction
    {
        private static readonly Dictionary<string, object> Running = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        internal static void Register(string progId, object app)
        {
            lock (Running) Running[progId] = app;
        }

        public static object GetObject(string PathName = null, string Class = null)
        {
            try
            {
                return Microsoft.VisualBasic.Interaction.GetObject(PathName, Class);
            }
            catch (Exception)
            {
            }
            lock (Running)
            {
                if (Class != null && Running.TryGetValue(Class, out var app)) return app;
            }
            return Microsoft.VisualBasic.Interaction.CreateObject(Class);
        }

        public static string InputBox(string Prompt, string Title = "", string DefaultResponse = "", int XPos = -1, int YPos = -1)
        {
            return Microsoft.VisualBasic.Interaction.InputBox(Prompt, Title, DefaultResponse, XPos, YPos);
        }
    }
}
