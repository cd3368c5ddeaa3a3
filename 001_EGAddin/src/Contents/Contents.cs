/*
 * Builds a PROC CONTENTS step for the host's active data set, driven by the host through the task
 * interfaces. Connect stores the consumer and titles the task after the active library and member.
 * Show copies three settings (details, case-insensitive ordering and output format) into a
 * ContentsForm and takes them back only on OK. SasCode turns those settings into code text,
 * OutputDataCount and OutputDataInfo report the optional WORK output table, and XmlState saves and
 * restores the settings as a small XML fragment. The consumer must be connected before Show, and
 * before OutputDataInfo when a data set is produced, because both read its active data.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using SAS.Shared.AddIns;
using System.Drawing.Design;
using System.Xml;
using System.IO;


namespace EGAddin.Contents
{
    public class Contents : ISASTask, ISASTaskAddIn, ISASTaskDescription
    {
        /// <summary>
        /// The numeric values are what WriteXML stores and ReadXML casts back, so renumbering them
        /// changes how saved state is read.
        /// </summary>
        public enum OutputFormat
        {
            Report = 0,
            Data   = 1,
            ReportAndData = 2
        } ;
        

        /// <summary>
        /// Set by Connect and cleared by Disconnect; Show, OutputDataInfo and BuildProcContentsCode
        /// read its ActiveData.
        /// </summary>
        private ISASTaskConsumer consumer = null;
        /// <summary>
        /// Replaced in Connect by a title naming the active data set; it is not saved in XmlState.
        /// </summary>
        private string label = "Data Set Contents";
        /// <summary>
        /// Defaults used until Show returns OK or XmlState restores saved values.
        /// </summary>
        private OutputFormat output = OutputFormat.Report;
        private bool details = true;
        private bool ignorecase = false;

        public Contents()
        {
        }

        #region Implement ISASTaskAddIn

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
                return "Data Set Contents";
            }
        }

        public void Disconnect()
        {
            consumer = null;
        }

        /// <summary>
        /// The return value is the number of entries placed in Items, here one.
        /// </summary>
        public int Languages(out string[] Items)
        {
            string[] str = { "en-US" };
            Items = str;
            return 1;
        }

        public string AddInDescription
        {
            get
            {
                return "Run PROC CONTENTS to create a report about the input data.";
            }
        }
        /// <summary>
        /// Throws instead of returning false when there is no consumer or no active data. On
        /// success the label becomes, for example, "Data set contents for MYLIB.CARS" for library
        /// MYLIB and member CARS.
        /// </summary>
        public bool Connect(ISASTaskConsumer Consumer)
        {
            consumer = Consumer;
            if (consumer == null || consumer.ActiveData == null)
                throw new AddInException("Cannot get to active data", 0);

            label = String.Format("Data set contents for {0}.{1}", consumer.ActiveData.Library, consumer.ActiveData.Member);
            return true;
        }
        public string Language
        {
            set
            {
                // we are not localized, so just ignore the setter
            }
        }

        public string ProductsRequired
        {
            get
            {
                return "BASE";
            }
        }

        public bool StandardCategory
        {
            get
            {
                return false;
            }
        }

        public bool GeneratesListOutput
        {
            get
            {
                return true;            // we definitely produce a report
            }
        }

        #endregion

        #region Implement ISASTaskDescription
        public string TaskName
        {
            get
            {
                return "Data set contents";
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

        /// <summary>
        /// Points to the assembly that holds this class; IconName gives the resource name paired
        /// with it.
        /// </summary>
        public string IconAssembly
        {
            get
            {
                return Assembly.GetExecutingAssembly().Location;
            }
        }

        public string Clsid
        {
            get
            {
                return "083565a5-7f3b-4d4e-a0ee-2278067f66ff";      // Guid for our task
            }
        }

        public ShowType TaskType
        {
            get
            {
                return ShowType.AddIn;
            }
        }

        public bool RequiresData
        {
            get
            {
                return true;
            }
        }

        public string IconName
        {
            get
            {
                return "EGAddin.Contents.Contents.ico";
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
                return "Runs PROC CONTENTS on the input data.";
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
                return "Data set contents";
            }
        }

        public string ProcsUsed
        {
            get
            {
                return "CONTENTS";
            }
        }
        public string WhatIsDescription
        {
            get
            {
                return "Runs PROC CONTENTS on the input data.";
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
        /// Only details, ignorecase and output round-trip through this property; label and consumer
        /// do not.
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
        #endregion

        #region Additional members
        public void Terminate()
        {
            // nothing to do here.
        }
        /// <summary>
        /// Reports at most one table, at index 0, and only when data output is selected. Its name
        /// must match the OUT= table in BuildProcContentsCode: member CARS gives WORK.CTSCARS in
        /// both places. Every other index or setting returns None with null Source and Label.
        /// </summary>
        public OutputData OutputDataInfo(int Index, out string Source, out string Label)
        {
            // We produce a data set only when the data output is selected

            if (Index == 0)
            {
                if (output == OutputFormat.Data || output == OutputFormat.ReportAndData)
                {
                    Source = string.Format("WORK.CTS{0}", consumer.ActiveData.Member);
                    Label = label;
                    return OutputData.Ready;
                }
            }
            Source = null;
            Label = null;
            return OutputData.None;
        }
        public string SasCode
        {
            get
            {
              return this.BuildProcContentsCode();
            }
        }
        public bool Initialize()
        {
            return true;
        }
        /// <summary>
        /// Fails before opening the dialog if Connect has not supplied active data.
        /// </summary>
        public ShowResult Show(IWin32Window Owner)
        {
            if (consumer == null || consumer.ActiveData == null)
                throw new AddInException("Cannot get to active data", 0);

            // show a simple dialog.
            ContentsForm form = new ContentsForm();
            // set dialog defaults
            form.Text = label;
            form.IgnoreCase = ignorecase;
            form.ShowDetails = details;
            form.OutputFormat = output;

            // The form's properties are copied back only on OK, so Cancel leaves the task's
            // settings unchanged. The form is disposed on both paths.
            if (DialogResult.OK == form.ShowDialog(Owner))
            {
                // update our settings
                ignorecase = form.IgnoreCase;
                details = form.ShowDetails;
                output = form.OutputFormat;
                form.Dispose();
                return ShowResult.OK;
            }
            else
            {
                // user cancelled the dialog.
                form.Dispose();
                return ShowResult.Cancel;
            }
        }
        public string Label
        {
            get
            {
                return label;
            }
            set
            {
                label = value;
            }
        }
        /// <summary>
        /// Must agree with OutputDataInfo: one table for Data or ReportAndData, none for Report.
        /// </summary>
        public int OutputDataCount
        {
            get
            {
                if (output == OutputFormat.Data || output == OutputFormat.ReportAndData)
                    return 1;
                else
                    return 0;
            }
        }
        #endregion

        #region Private members
        /// <summary>
        /// Returns an empty string when no consumer or active data is connected.
        /// </summary>
        private string BuildProcContentsCode()
        {
            // Build a simple PROC CONTENTS statement.

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            if (consumer != null && consumer.ActiveData != null)
            {
                string fullname = string.Format("{0}.{1}", consumer.ActiveData.Library, consumer.ActiveData.Member);
                // Each option starts with a newline and tab so that every option appears on its
                // own line of the generated code.
                string scDetailsOption = details ? "\n\tDETAILS " : "\n\tNODETAILS ";
                string scOrderOption = ignorecase ? "\n\tORDER=IGNORECASE " : "";
                // The report is suppressed with NOPRINT only in the Data case.
                string scNoPrint = (output == OutputFormat.ReportAndData || output == OutputFormat.Report) ? "" : "\n\tNOPRINT ";
                // The OUT= table is named WORK.CTS followed by the member name, the same name that
                // OutputDataInfo reports.
                string scOut = (output == OutputFormat.ReportAndData || output == OutputFormat.Data) ? string.Format("\n\tOUT=WORK.CTS{0} ", consumer.ActiveData.Member) : "";

                // Example: MYLIB.CARS with details on, ignorecase off and output Data gives "PROC
                // CONTENTS DATA=MYLIB.CARS\n\tDETAILS \n\tNOPRINT \n\tOUT=WORK.CTSCARS ;
                // \n\tRUN;".
                sb.AppendFormat("PROC CONTENTS DATA={0}{1}{2}{3}{4}; \n\tRUN;", fullname, scDetailsOption, scOrderOption, scNoPrint, scOut);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Writes Details, IgnoreCase and OutputFormat in this order, which ReadXML reads back in
        /// sequence. Booleans use XmlConvert text and the format is stored as its int value.
        /// </summary>
        private string WriteXML()
        {
            StringWriter sw = new StringWriter();
            XmlTextWriter xml = new XmlTextWriter(sw);
            xml.WriteStartElement("Contents");
            xml.WriteElementString("Details", XmlConvert.ToString(details));
            xml.WriteElementString("IgnoreCase", XmlConvert.ToString(ignorecase));
            xml.WriteElementString("OutputFormat", XmlConvert.ToString((int)output));
            xml.WriteEndElement();
            xml.Close();
            return sw.ToString();
        }
        /// <summary>
        /// Null or empty input leaves the current settings in place. Fields are assigned one at a
        /// time, so if a later element fails to parse, the error is swallowed and the fields read
        /// before it keep their new values.
        /// </summary>
        private void ReadXML(string xml)
        {
            if (xml != null && xml.Length > 0)
            {
                try
                {
                    StringReader sr = new StringReader(xml);
                    XmlTextReader txt = new XmlTextReader(sr);
                    txt.ReadStartElement("Contents");
                    details = XmlConvert.ToBoolean(txt.ReadElementString("Details"));
                    ignorecase = XmlConvert.ToBoolean(txt.ReadElementString("IgnoreCase"));
                    output = (OutputFormat)XmlConvert.ToInt32(txt.ReadElementString("OutputFormat"));
                    txt.ReadEndElement();
                    txt.Close();
                }
                catch
                { 
                    // ignore, use defaults
                }
            }
        }
        #endregion
    }
}
