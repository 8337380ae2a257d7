// CANCutter's settings, kept in CCSettings.xml in the current folder: the time message ID, whether
// the preparation for the Workshop is on, and the Cut flag of each of the 8 CAN channels (one
// Table/Element_CAN/Cut element each).
namespace CANcutter {
    using System;
    using System.Xml.Linq;

    public class clsSettings {
        private const string FileName = "CCSettings.xml";

        public XDocument xdoc;
        public bool enable_cut = false;
        /// <summary>
        /// Window1 shifts it right 3 bits: the default gives 24474, the ID Window1 starts with.
        /// </summary>
        public uint IDTimeMess = 24474 << 3;
        public bool[] Cut = { true, true, true, true, true, true, true, true };

        /// <summary>
        /// Reads CCSettings.xml. An element missing from the file leaves its value as it was.
        /// </summary>
        public void LoadSettings() {
            xdoc = XDocument.Load(FileName);
            XElement table = xdoc.Element("Table");
            if (table.Element("IDTimeMess") != null) IDTimeMess = Convert.ToUInt32(table.Element("IDTimeMess").Value);
            if (table.Element("enable_cut") != null) enable_cut = Boolean.Parse(table.Element("enable_cut").Value);
            int i = 0;
            foreach (XElement el in table.Elements("Element_CAN")) {
                if (el.Element("Cut") != null) Cut[i] = Boolean.Parse(el.Element("Cut").Value);
                i++;
            }
        }

        /// <summary>
        /// Writes CCSettings.xml from the current values (the defaults on a new instance).
        /// </summary>
        public void CreateSettingsFile() {
            XElement table = new XElement("Table",
                new XElement("IDTimeMess", IDTimeMess),
                new XElement("enable_cut", enable_cut));
            foreach (bool cut in Cut)
                table.Add(new XElement("Element_CAN", new XElement("Cut", cut)));
            xdoc = new XDocument(table);
            xdoc.Save(FileName);
        }
    }
}
