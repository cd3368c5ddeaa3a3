using System;
using System.IO;
using System.Windows.Forms;

using SAS.Shared.AddIns;
using System.Xml;

namespace EGAddin.CharacterizeData
{
    public class CharacterizeData : ISASTask
    {
        #region Member data

        // local consumer object we'll use to get local information about the SAS
        // environment.
        ISASTaskConsumer consumer = null;

        #region Current data values

        // the current library we want to use.
        string library = "WORK";

        // whether to include charts in the report.
        bool bCharts = false;

        // we're either formatting single data set or all of them.
        bool bAllMembers = true;

        // if bAllMembers is false, the dataset string will be non-blank.
        string dataset = "";

        // the max # of observations to display for extremes and missing obs
        int catobs = 30;

        #endregion

        #endregion

        #region Constructor

        public CharacterizeData()
        {
        }


        #endregion

        #region ISASTask Members

        public bool VisibleInManager
        {
            get
            {
                return true;
            }
        }

        public string AddInName
        {
            get
            {
                return "Characterize Data";
            }
        }

        /// <summary>
        /// Dropping the consumer means Show must not be called again until Connect has supplied a
        /// new one.
        /// </summary>
        public void Disconnect()
        {
            consumer = null;
            return;
        }

        public int Languages(out string[] Items)
        {
            // Item[0] should contain the language.
            // This add-in will also record the locale (en-US).
            
            Items = new string[1];
            Items[0] = "en-US";
            
            // Indicate the number of languages supported.
            return 1;
        }

        public string AddInDescription
        {
            get 
            {
                return "Analyze data in a library and report on its characteristics.";
            }
        }


        /// <summary>
        /// The reference is handed on to the form on each Show, where it is used to list servers
        /// and libraries and to open a workspace.
        /// </summary>
        public bool Connect(ISASTaskConsumer Consumer)
        {
            // Keep an object reference to ISASTaskConsumer for later use.
            // My add-in uses this to query various collections for information, etc...
            consumer = Consumer;

            return true;
        }

        public string Language
        {
            set
            {
            }
        }

        public string ProductsRequired
        {
            get
            {
                // In the dev guide, this is supposed to be returned as a SAS library prefix,
                // as in the following example: "BASE, STAT, QC".
                return "BASE";
            }
        }

        public bool StandardCategory
        {
            get
            {
               return false;	// This add-in defines a custom add-in category.
            }
        }

        public bool GeneratesListOutput
        {
            get
            {
                return true;	// This add-in generates HTML output.
            }
        }

        public string TaskName
        {
            get
            {
                return "Characterize Data";
            }
        }

        public string Validation
        {
            get
            {
                return "SAS Sample";
            }
        }

        public string TaskCategory
        {
            get
            {
                return Global.Category;
            }
        }

        public string IconAssembly
        {
            get
            {
                // The icon resource can be situated in another assembly, though...
                return System.Reflection.Assembly.GetExecutingAssembly().Location;
            }
        }

        public string Clsid
        {
            get
            {
                return "6367fa75-6730-40d7-8d8b-3744baf252ad";
            }
        }

        public ShowType TaskType
        {
            get
            {
                // shows up in the "SAS Tasks" menu.
                return ShowType.SASTask;
            }
        }

        public bool RequiresData
        {
            get
            {
                // data opened in EG can be used as input.
                return false;
            }
        }

        public string IconName
        {
            get
            {
                return "EGAddin.CharacterizeData.Characterize.ico";
            }
        }

        public int MinorVersion
        {
            get
            {
                return 0;
            }
        }

        public int MajorVersion
        {
            get
            {
                return 1;
            }
        }

        public int NumericColsRequired
        {
            get
            {
                return 0;
            }
        }

        public string TaskDescription
        {
            get
            {
                return "Characterize the data in a library";
            }
        }

        public bool GeneratesSasCode
        {
            get
            {
                return true;
            }
        }

        public string FriendlyName
        {
            get
            {
                return "Characterize Data";
            }
        }

        public string ProcsUsed
        {
            get
            {
                return "DATA step; SUMMARY";
            }
        }

        public string WhatIsDescription
        {
            get
            {
                return "Add some stuff here";
            }
        }

        public string ProductsOptional
        {
            get
            {
                return "";
            }
        }

        public string RunLog
        {
            get
            {
                return null;
            }
        }

        /// <summary>
        /// The host reads and writes the task settings through this property; its shape must match
        /// between WriteXML and ReadXML.
        /// </summary>
        public string XmlState
        {
            get
            {
                return WriteXML();
            }
            set
            {
                ReadXML(value);
            }
        }

        public void Terminate()
        {
            return;
        }

        public OutputData OutputDataInfo(int Index, out string Source, out string Label)
        {
            Source = null;
            Label = null;
            return OutputData.None;
        }

        public string SasCode
        {
            get
            {
                // An unchecked all-members option or a blank data set name both fall back to
                // _ALL_, so the macro never receives an empty dsn argument.
                string sDSN = (bAllMembers || dataset.Length == 0) ? "_ALL_" : dataset;
                // The count is passed through without a range check, because the form stores
                // whatever integer the user typed, including zero or a negative value.
                string sCat = catobs.ToString();

                // the source of the main macro
                string sMacro = Global.ReadFileFromAssembly("EGAddin.CharacterizeData.Characterize_Data.sas");

                // the call to the main macro
                string sCode = string.Format("%charact(dsn={0},lib={1},catobs={2});", sDSN, library, sCat);

                // any styling/graphing code to append
                string sGraph = bCharts ? Global.ReadFileFromAssembly("EGAddin.CharacterizeData.GraphCode.sas") : "";

                // return our overall SAS code
                return sMacro + Environment.NewLine + sCode + Environment.NewLine + sGraph;
            }
        }

        public bool Initialize()
        {
            return true;
        }

        public ShowResult Show(System.Windows.Forms.IWin32Window Owner)
        {
			// Instantiate the form and call its Consumer property to set the consumer object.
			CharacterizeDataForm TaskForm = new CharacterizeDataForm();
            // The form's Load handler throws if this is null, so Connect must have run before
            // Show.
            TaskForm.Consumer = consumer;

            // pass in our current settings
            TaskForm.Library = library;
            TaskForm.IncludeCharts = bCharts;
            TaskForm.DataSet = dataset;
            TaskForm.AllMembers = bAllMembers;
            TaskForm.Catobs = catobs;

            // The dialog is owned by the host's window and disposed once its settings are read.
            if (TaskForm.ShowDialog(Owner) == DialogResult.OK)
			{
				library = TaskForm.Library;
                bCharts = TaskForm.IncludeCharts;
                bAllMembers = TaskForm.AllMembers;
                catobs = TaskForm.Catobs;
                // The data set is only taken back when a single member is chosen, so switching to
                // all members keeps the last single choice for the next time the dialog opens.
                if (!bAllMembers)
                    dataset = TaskForm.DataSet;

                TaskForm.Dispose();
                return ShowResult.OK;
			}
			else
			{
				TaskForm.Dispose();
				return ShowResult.Cancel;	// Dialog was cancelled.
			}
            
         }

        public string Label
        {
            get
            {
                return "Characterize Data";	// Output data does not use labels in this add-in (never called).
            }
            set
            {
            }
        }

        public int OutputDataCount
        {
            get
            {
                return 0;	// Add-in doesn't return any output data.
            }
        }

        #endregion

        #region Support methods

        /// <summary>
        /// The element order written here is the exact order ReadXML expects, so add or reorder
        /// elements in both methods together.
        /// </summary>
        private string WriteXML()
        {
            // Use a StringWriter and an XmlWriter to write our own output stream. Since it is encoded in
            // UTF-16, we need to use the StringWriter which handles the conversions.
            StringWriter swOut = new StringWriter();
            // The writer emits no XML declaration, so the state string begins directly with the
            // root element.
            XmlTextWriter writer = new XmlTextWriter(swOut);

            writer.WriteStartElement("CharacterizeData");   // root element

            writer.WriteElementString("Library", library);
            writer.WriteElementString("DataSet", dataset);
            writer.WriteElementString("ShowCharts", System.Xml.XmlConvert.ToString(bCharts));
            writer.WriteElementString("AllMembers", System.Xml.XmlConvert.ToString(bAllMembers));
            writer.WriteElementString("CatObs", XmlConvert.ToString(catobs));

            writer.WriteEndElement();

            // close up our writer and return the string
            writer.Close();

            return swOut.ToString();
        }

        /// <summary>
        /// An empty or null string leaves the current settings untouched.
        /// </summary>
        private void ReadXML(string xml)
        {
            if (xml != null && xml.Length > 0)
            {
                // Fields are assigned one at a time as they are read, so a failure partway through
                // keeps the values already read and leaves the rest at their earlier values; the
                // empty catch hides the error.
                try
                {
                    // we use a string reader, which reads directly from the .NET string.
                    StringReader sr = new StringReader(xml);

                    // now a simple xml text reader
                    XmlTextReader tr = new XmlTextReader(sr);

                    // read the root element and move down a level
                    tr.ReadStartElement("CharacterizeData");

                    // now read each element and convert it's text value to what we need
                    library = tr.ReadElementString("Library");
                    dataset = tr.ReadElementString("DataSet");
                    bCharts = XmlConvert.ToBoolean(tr.ReadElementString("ShowCharts"));
                    bAllMembers = XmlConvert.ToBoolean(tr.ReadElementString("AllMembers"));
                    // A CatObs value that is not an integer throws here, after library, dataset
                    // and both flags have already been replaced.
                    catobs = XmlConvert.ToInt32(tr.ReadElementString("CatObs"));

                    // move back up a level and close the reader
                    tr.ReadEndElement();
                    tr.Close();
                }
                catch
                {
                }
            }
        }

        #endregion


    }
}
