/*
 * Connects to a running AutoCAD instance through COM late binding, lets the user pick entities on
 * screen, and returns each point entity's coordinates as a list of points. Import first binds to
 * the application and its active document. It then removes any earlier selection set with the same
 * generated name, creates a new one and runs an interactive on-screen selection. Only entities
 * whose object name equals AcDbPoint, compared as text regardless of case, are kept, and each gets
 * a code counting up from 1 in enumeration order. Failures are reported through ErrorOccured
 * rather than thrown.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using norrarix.Measurements.SimTrans;
namespace norrarix.Plugins
{
    public class AutoCadPointImporter : IPFImport
    {
        private IHost objHost;
        private object ACADapp;
        private object ACADdoc;
        private bool _Initialized;
        private bool _Active;
        /// <summary>
        /// Holds the coordinates of the most recent point read; each read replaces the array the
        /// constructor allocated, with indices 0, 1 and 2 taken as X, Y and Z.
        /// </summary>
        private double[] PCord;

        public string Author
        {
            get { return "Brightline Survey Software"; }
        }
        public List<string> FileExtensions
        {
            // A new empty list on every call, so no file types are offered.
            get { return new List<string>(); }
        }
        public string SourceName
        {
            get { return "AutoCAD"; }
        }
        public string Version
        {
            get { return "1.1"; }
        }
        public string Description
        {
            get { return "Select & import points"; }
        }
        
        public event IPFImport.ErrorOccuredEventHandler ErrorOccured;

        public event IPFImport.MessageEventHandler Message;

        public AutoCadPointImporter()
        {
            this.PCord = new double[3];
        }

        public void Initialize(IHost Host)
        {
            this.objHost = Host;
        }
        public List<ISimPoint> Import()
        {
            try
            {
                // With a null path, GetObject attaches to an already running instance registered
                // under this ProgID; if none is running it throws and Import returns null.
                ACADapp = Interaction.GetObject(null, "AutoCAD.Application");
                ACADdoc = NewLateBinding.LateGet(ACADapp, null, "ActiveDocument", new object[0], null, null, null);
                _Initialized = true;
                _Active = true;
                // Shows the AutoCAD window so the user can make the on-screen selection that
                // follows.
                NewLateBinding.LateSet(ACADapp, null, "visible", new object[]
				{
					true
				}, null, null);
            }
            catch (Exception)
            {
                this.ErrorOccured?.Invoke("Can not connect to Autocad");
                return null;
            }
            List<ISimPoint> list = new List<ISimPoint>();
            Random random = new Random();
            // The number forms the selection set name, so 42 gives "AQ42" and -7 gives "AQ-7".
            int selectionSetNumber = random.Next(int.MinValue, int.MaxValue);
            int pointNumber = 0;
            try
            {
                // Item throws when no set by this name exists, and the empty catch ignores that;
                // this step only clears and deletes a leftover set so that Add below gets a name
                // not in use.
                object selectionSet = NewLateBinding.LateGet(NewLateBinding.LateGet(ACADdoc, null, "SelectionSets", new object[0], null, null, null), null, "Item", new object[]
				{
					"AQ" + Conversions.ToString(selectionSetNumber)
				}, null, null, null);
                NewLateBinding.LateCall(selectionSet, null, "Clear", new object[0], null, null, null, true);
                NewLateBinding.LateCall(selectionSet, null, "Delete", new object[0], null, null, null, true);
            }
            catch (Exception)
            {
            }
            try
            {
                object selectionSet = NewLateBinding.LateGet(NewLateBinding.LateGet(ACADdoc, null, "SelectionSets", new object[0], null, null, null), null, "Add", new object[]
				{
					"AQ" + Conversions.ToString(selectionSetNumber)
				}, null, null, null);
                // Control stays here until the user finishes picking in AutoCAD.
                NewLateBinding.LateCall(selectionSet, null, "SelectONSCREEN", new object[0], null, null, null, true);
                IEnumerator enumerator = null;
                try
                {
                    enumerator = ((IEnumerable)selectionSet).GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        object entity = RuntimeHelpers.GetObjectValue(enumerator.Current);
                        if (Strings.StrComp(Conversions.ToString(NewLateBinding.LateGet(entity, null, "objectname", new object[0], null, null, null)), "AcDbPoint", CompareMethod.Text) == 0)
                        {
                            // Checked arithmetic throws on overflow, which the outer catch reports
                            // as an interruption.
                            pointNumber = checked(pointNumber + 1);
                            this.PCord = (double[])NewLateBinding.LateGet(entity, null, "coordinates", new object[0], null, null, null);
                            SimPoint simPoint = new SimPoint();
                            simPoint.Code = pointNumber.ToString();
                            simPoint.X = this.PCord[0];
                            simPoint.Y = this.PCord[1];
                            simPoint.Z = this.PCord[2];
                            list.Add(simPoint);
                        }
                    }
                }
                finally
                {
                    if (enumerator is IDisposable)
                    {
                        (enumerator as IDisposable).Dispose();
                    }
                }
            }
            catch (Exception)
            {
                // Any exception here still returns the points gathered before it, unlike a failed
                // connection, which returns null.
                this.ErrorOccured?.Invoke("Action Interrupted");
                return list;
            }
            // The COM references are cleared only on this success path.
            ACADapp = null;
            ACADdoc = null;
            return list;
        }
    }
}
