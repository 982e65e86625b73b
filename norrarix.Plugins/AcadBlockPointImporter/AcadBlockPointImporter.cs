/*
 * Connects to a running AutoCAD through COM late binding, asks the user for two attribute tag
 * names, lets them pick objects on screen and turns matching block references into points.
 * Initialize only stores the host, and Import does all the work. Code and height come from the
 * block attributes whose tags match the first and second name, while X and Y come from the block
 * insertion point. Failures are reported through ErrorOccured rather than thrown: a failed
 * connection returns null, and an error during selection returns the points gathered so far.
 */
using System;
using System.Collections.Generic;

using norrarix.Measurements.SimTrans;

using Interaction = Microsoft.VisualBasic.Interaction;
using Information = Microsoft.VisualBasic.Information;
using Conversions = Microsoft.VisualBasic.CompilerServices.Conversions;


namespace norrarix.Plugins
{
    public class AcadBlockPointImporter : IPFImport
    {
    
        // IPFImport Interface definitions
        #region " Properties "
    
        public string Author
        {
            get { return "Example Soft"; }
        }
    
        public string Description
        {
            get { return "Select & import points (blocks)"; }
        }
        
        public List<string> FileExtensions
        {
            // A new empty list is returned on each call, so no file extensions are offered.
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
    
        #endregion
    
        public event IPFImport.ErrorOccuredEventHandler ErrorOccured;
        public event IPFImport.MessageEventHandler Message;
    
        private IHost objHost;
    
    
        private dynamic ACADapp;
    
        private dynamic ACADdoc;
    
        private bool _Initialized;
    
        private bool _Active;
    
        /// <summary>
        /// Each block's insertion point is read into this buffer, which is replaced by the array
        /// AutoCAD returns for that block.
        /// </summary>
        private double[] PCord;
        
        public AcadBlockPointImporter()
        {
            PCord = new double[3];
        }
    
        public void Initialize(IHost Host)
        {
            objHost = Host;
        }
    
        public List<ISimPoint> Import()
        {
            try
            {
                // GetObject with a null path attaches to an AutoCAD that is already running; if
                // none is running, the catch returns null, which callers must tell apart from an
                // empty list.
                ACADapp = Interaction.GetObject(null, "AutoCAD.Application");
                ACADdoc = ACADapp.ActiveDocument;
                _Initialized = true;
                _Active = true;
                ACADapp.visible = true;
            }
            catch (Exception ex)
            {
                ErrorOccured?.Invoke("Can not connect to Autocad");
    
                return null;
            }
    
            var PList = new List<ISimPoint>();
            var Rnd = new Random();
            // The selection set is named "AQ" plus this random number, and the block below deletes
            // any leftover set of that exact name, ignoring the exception raised when none exists.
            var SelectionSetNumber = Rnd.Next(int.MinValue, int.MaxValue);
            dynamic selectionSet;
    
            // Delete existing import selection set
            try
            {
                selectionSet = ACADdoc.SelectionSets.Item("AQ" + SelectionSetNumber);
                selectionSet.Clear();
                selectionSet.Delete();
            }
            catch (Exception ex)
            {
            }
    
            var strMsg = "Enter Code and Height tag seperated by space";
            var IsFirstTime = true;
            string input;
    
            while (true)
            {
                input = Interaction.InputBox(strMsg, "AutoCAD block point import", "CodeTag HeightTag");
                // InputBox gives empty text when the user cancels, which ends the import.
                if (input == "")
                    return PList;
                // Input is accepted only if a space remains after trimming, so it holds at least
                // two tokens; "PNO ELEV" gives TagList ["PNO", "ELEV"], and any tokens after the
                // second are ignored.
                if (input != null && input.Trim() != "" && input.Trim().Contains(" "))
                    break;
                if (IsFirstTime)
                    strMsg = strMsg + "\r\nPlease use the suggested format.";
                IsFirstTime = false;
            }
    
    
            var tagFound = false;
            var TagList = input.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
    
            try
            {
                selectionSet = ACADdoc.SelectionSets.Add("AQ" + SelectionSetNumber);
                selectionSet.SelectONSCREEN();
                foreach (dynamic ent in selectionSet)
                {
                    // Only block references are used, and other picked entities are skipped.
                    if (ent.objectname == "AcDbBlockReference")
                    {
                        var atts = ent.GetAttributes;
                        var apt = new SimPoint();
                        tagFound = false;
                        // The loop bounds are read from the COM array with LBound and UBound
                        // instead of assuming it starts at zero.
                        for (int j = Information.LBound(atts, 1), loopTo = Information.UBound(atts, 1); j <= loopTo; j++)
                        {
                            var tag = atts[j].TagString;
                            // A block with only one matching tag is still added, with the other
                            // field left unset; if both names are the same, only Code is filled.
                            if (tag == TagList[0])
                            {
                                apt.Code = Conversions.ToString(atts[j].TextString);
                                tagFound = true;
                            }
                            else if (tag == TagList[1])
                            {
                                apt.Z = Conversions.ToDouble(atts[j].TextString);
                                tagFound = true;
                            }
                        }
    
                        // The insertion point holds X, Y and Z, but Z is taken only from the
                        // height attribute.
                        PCord = (double[])ent.insertionPoint;
                        apt.X = PCord[0];
                        apt.Y = PCord[1];
                        if (tagFound)
                            PList.Add(apt);
                        apt = null;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorOccured?.Invoke("Action Interrupted");
    
                return PList;
            }
    
            ACADapp = null;
            ACADdoc = null;
            return PList;
        }
    
    }
}
