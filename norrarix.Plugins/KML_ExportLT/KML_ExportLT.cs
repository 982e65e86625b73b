/*
 * Writes a list of WGS84 world coordinates to a KML file for Google Earth. Export checks the list,
 * asks the user for a target path through a save dialog, and then builds the XML from the top
 * down. getDocument wraps getFolders, which holds one Placemark per point, built by
 * getPointElements and getSinglePointElement. Errors and the success message go out through events
 * and are silent when nothing subscribes.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml.Linq;
using norrarix.Interfaces;


namespace norrarix.Plugins
{
    public class KML_ExportLT : IWCExport
    {
        /// <summary>
        /// Every element name is created in this namespace, so the whole tree shares it.
        /// </summary>
        private const string KmlNamespace = "http://www.opengis.net/kml/2.2";
        private IHost objHost;
        public string Author
        {
            get
            {
                // Get Author --------------------------------------------
                return "garranix soft";
            }
        }


        public string Description
        {
            get
            {
                // Get Description ---------------------------------------
                return "Exports WGS84 geodetic coordinates to a kml Google Earth file";
            }
        }

        public string TargetName
        {
            get
            {
                // Get TargetName ----------------------------------------
                return "Google Earth";
            }
        }

        public string Version
        {
            get
            {
                // Get Version -------------------------------------------
                return  "1.0";
            }
        }

        public event IWCExport.ErrorOccuredEventHandler ErrorOccured;

        public event IWCExport.MessageEventHandler Message;

        public void Initialize(IHost Host)
        {
            // Initialize --------------------------------------------
            objHost = Host;
        }

        /// <summary>
        /// A null or empty list raises ErrorOccured and writes nothing, and cancelling the dialog
        /// returns with no file and no message. The file is written only after the whole tree is
        /// built, and Save overwrites any existing file at that path.
        /// </summary>
        public void Export(System.Collections.Generic.List<norrarix.Interfaces.ISimWorldCord> Points)
        {
            // Export ------------------------------------------------

            if (Points == null)
            {
                if (ErrorOccured == null)
                    return;
                this.ErrorOccured("Point list does not exist");
                return;
            }

            if (Points.Count == 0)
            {
                if (ErrorOccured == null)
                    return;
                ErrorOccured("Point list is empty ");
                return;
            }

            string filename = string.Empty;

            // The using block disposes of the dialog before anything is written. AddExtension
            // appends .kml when the user types a name without one.
            using (System.Windows.Forms.SaveFileDialog objSFD = new System.Windows.Forms.SaveFileDialog())
            {
                objSFD.Filter = "Google Earth KML (*.kml)|*.kml";
                objSFD.AddExtension = true;

                if (objSFD.ShowDialog() == System.Windows.Forms.DialogResult.OK) filename = objSFD.FileName; else return;
            }

            XDocument xDoc = new XDocument();
            xDoc.Declaration = new XDeclaration("1.0", "UTF-8", "yes");

            XElement mKML = new XElement(XName.Get("kml", KmlNamespace));

            // Declares the KML namespace as the default and adds the gx, kml and atom prefixes on
            // the root element.
            mKML.Add(new XAttribute(XName.Get("xmlns", ""), KmlNamespace));
            mKML.Add(new XAttribute(XName.Get("gx", "http://www.w3.org/2000/xmlns/"), "http://www.google.com/kml/ext/2.2"));
            mKML.Add(new XAttribute(XName.Get("kml", "http://www.w3.org/2000/xmlns/"), KmlNamespace));
            mKML.Add(new XAttribute(XName.Get("atom", "http://www.w3.org/2000/xmlns/"), "http://www.w3.org/2005/Atom"));

            // The full path the user chose also becomes the Document name.
            mKML.Add(getDocument(Points, filename));

            
            xDoc.Add(mKML);
            xDoc.Save(filename);           

            if (Message == null)
                return;
            Message("Successfully saved to " + filename);

        }


        private XElement getDocument(List<ISimWorldCord> PL, string filename)
        {
            XElement mDocument = new XElement(XName.Get("Document", KmlNamespace));

            mDocument.Add(new XElement(XName.Get("name", KmlNamespace), filename)); // Document / name
            mDocument.Add(new XElement(XName.Get("open", KmlNamespace), "1")); // Document / open
            mDocument.Add(new XElement(XName.Get("visibility", KmlNamespace), "1")); // Document / visibility

            mDocument.Add(getFolders(PL));

            return mDocument;
        }

        /// <summary>
        /// A single Points folder holds every placemark, in the order of the list.
        /// </summary>
        private XElement getFolders(List<ISimWorldCord> PL)
        {
            XElement mFolder = new XElement(XName.Get("Folder", KmlNamespace));

            mFolder.Add(new XElement(XName.Get("name", KmlNamespace), "Points")); 
            mFolder.Add(new XElement(XName.Get("open", KmlNamespace), "1"));
            mFolder.Add(new XElement(XName.Get("visibility", KmlNamespace), "1"));
            mFolder.Add(new XElement(XName.Get("description", KmlNamespace), "Created by 'KML_ExportLT' plugin"));

            mFolder.Add(getPointElements(PL));

            return mFolder;
        }


        /// <summary>
        /// Adding this List of XElement to the folder inserts each element as a separate child.
        /// </summary>
        private List<XElement> getPointElements(List<ISimWorldCord> PL)
        {
            List<XElement> aNode = new List<XElement>();

            int mLoopTo = PL.Count - 1;
            for (int i = 0; i <= mLoopTo; i++)
                aNode.Add(getSinglePointElement(PL[i]));
            return aNode;
        }

        /// <summary>
        /// The Point gets an id attribute only when Code is not null. Coordinates are written
        /// longitude first, then latitude and height, in the invariant culture so the decimal point
        /// stays a dot and commas separate only the three values. For example, longitude 10.5,
        /// latitude 59.9 and height 12 give "10.5,59.9,12".
        /// </summary>
        private XElement getSinglePointElement(ISimWorldCord P)
        {
            XElement mPlacemark = new XElement(XName.Get("Placemark", KmlNamespace)); // Document / Folder / Placemark

            mPlacemark.Add(new XElement(XName.Get("name", KmlNamespace), P.Code));
            mPlacemark.Add(new XElement(XName.Get("description", KmlNamespace), P.Description));

            XElement mPoint = new XElement(XName.Get("Point", KmlNamespace));
            if (P.Code != null)
                mPoint.Add(new XAttribute(XName.Get("id", ""), P.Code)); // Document / Folder /  Placemark / Point

            mPoint.Add(new XElement(XName.Get("extrude", KmlNamespace), "0"));
            // With clampToGround the point sits on the terrain, and the height value is not used
            // to place it.
            mPoint.Add(new XElement(XName.Get("altitudeMode", KmlNamespace), "clampToGround"));
            mPoint.Add(new XElement(XName.Get("coordinates", KmlNamespace), P.LongitudeDecimal.ToString(CultureInfo.InvariantCulture) + "," + P.LatitudeDecimal.ToString(CultureInfo.InvariantCulture) + "," + P.Height.ToString(CultureInfo.InvariantCulture)));

            mPlacemark.Add(mPoint);

            return mPlacemark;



        }





    }



}
