using System;
using System.Windows.Forms;
using System.Text;

using SAS;
using SAS.Shared.AddIns;
using Microsoft.Win32;
using System.Reflection;
using sd = System.Diagnostics;

namespace SAS.CustomTasks.LoanCompare
{
    /// Class that provides the implmentation for the Lona Compare task.
    public class LoanCompare : ISASTaskAddIn
    {
        #region constants
        // These strings could be localized if a resource file was used.

        private string sLabel           = "Custom Task";
        private string sAddInName       = "Loan Compare";
        private string sAddInDescription= "Compares Loans";
        private string sProductsReq     = "BASE";
        private string sProductsOpt     = "";

        private string sTaskName        = "Loan Compare";
        private string sCategory        = "SAS Custom Task";
        private string sTaskDescription = "Compares Loans";
        private string sFriendlyName    = "Loan Compare";
        private string sWhatIsDescription = "Compares Loans";
        #endregion

        private ISASTaskConsumer consumer = null;


        #region general such as that is required of all tasks.
        /// Called when the task needs to be unloaded from memory
        public void Disconnect() { this.consumer = null; }

        /// Returns the set of languages that the add-in supports.
        /// The data must be returned in the array entered in the "out" parameter.
        /// The return value is the nuber of languages. Return -1 and the data is unused.
        /// If -1 is returned, then the empty string is used as the language.
        /// <param name="Items">String array where the set of languages is stored.</param>
        /// <returns>Number of languages. </returns>
        public int Languages(out string [] Items)
        {
            // The array length must equal the returned count.
            Items = new string[1];
            Items[0] = "en-US";
            return 1;
        }

        /// Used to provide a longer description of the task add-in such as in a management user interface.
        public string AddInDescription
        {
            get { return sAddInDescription; }
        }

        public string AddInName
        {
            get { return sAddInName; }
        }

        /// Called when the task is loaded so that it may save the SAS COnsumer pointer.
        /// <param name="Consumer">ISASTaskConsumer interface pointer.</param>
        /// <returns>True indicates that it was successfully connected, or that it was previously connected. False
        /// indicates that it was not successfully connected and should not be used.</returns>
        /// See ISASTaskConsumer for the services provided by EG.
        public bool Connect(ISASTaskConsumer Consumer)
        {
            this.consumer = Consumer;
            return true;
        }

        public string Language
        {
            set {   }
        }

        /// This is the list of products required such as "BASE SAS software" and "SAS/STAT"
        public string ProductsRequired
        {
            get { return sProductsReq;}
        }

        /// This is the list of products that may be required, but which the add-in can degrade functionality if it
        /// detects that they are not available.
        public string ProductsOptional
        {
            get { return sProductsOpt; }
        }

        /// As must as I can determine this is always false, since custom task derive this attribute from the category.
        public bool StandardCategory
        {
            get { return false; }
        }

        /// Does this custom task generate a table like one may expect to see immediately
        /// following the standard analyses in graph and list.  
        /// If this is false then #GeneratesSasCode, #GeneratesSasOutput
        public bool GeneratesListOutput
        {
            get { return true; }
        }

        /// I'm told that TaskName is the default tree node text.
        public string TaskName
        {
            get { return sTaskName; }
        }

        public string Validation
        {
            get { return ""; }
        }

        /// Returns the name of the assembly where the icons for this class are located.
        /// This single assembly houses all the 16x16 and 32x32 icons.
        public string IconAssembly
        {
            get
            {
                // This is the full path of the loaded assembly file, which the host uses to find
                // the icon resources.
                return Assembly.GetExecutingAssembly().Location;
            }
        }
        /// Returns the category of the custom task here.
        public string TaskCategory
        {
            get
            {
                return sCategory;
            }
        }

        /// This returns the unique idenfier among all custom tasks. You may construct one using uuidgen.exe.
        public string Clsid
        {
            // EB986C34-3EBE-4629-AA26-7E48E4AC972C
            get { return "EB986C34-3EBE-4629-AA26-7E48E4AC972C"; }

        }

        /// Does this task normally require a table to be selected?
        public ShowType TaskType
        {
            get { return ShowType.Default; }
        }
        public bool Initialize()
        {
            // Do any one time initializations the custom task requires here and return 
            // true.
            return true;
        }

        /// Called when the task is being shut down.
        public void Terminate()
        {
        }

        /// Return true if the task requires data to be selected.
        public bool RequiresData
        {
            get { return false; }
        }

        /// Display the dialog box as needed.
        /// <param name="Owner">Parent window for a modal dialog.</param>
        /// <returns>ShowResult.OK results in the code being generated. ShowResult.Cancel indicates that the code should not be made.</returns>
        public ShowResult Show(System.Windows.Forms.IWin32Window Owner)
        {
            // The form gets this task object so it can read and write the option properties
            // directly; only an OK close counts as accepting the settings.
            LoanCompareForm f = new LoanCompareForm();
            // The dialog title is the current Label, which the host can change through the Label
            // setter.
            f.Text          = sLabel; // This should normally be the same as what is seen in the task tree.
            f.taskModel     = this;   // Make the task known to the dialog box so that it knows where to get the current state of the task.

            System.Windows.Forms.DialogResult result = f.ShowDialog(Owner);
            f.Dispose();
            if (System.Windows.Forms.DialogResult.OK == result)
                return ShowResult.OK;
            return ShowResult.Cancel;
        }

        /// This is the name of the icon resource files; it included the .16x16.ico or the .32x32.ico where they live..
        public string IconName
        {
            get{ return "SAS.CustomTasks.LoanCompare.LoanCompare.ico";}
        }

        /// Minor version of the task. GE uses this to determine compatibility among versions of a same custom task.
        public int MinorVersion
        {
            get { return 0; }
        }

        /// Major version of the task.
        public int MajorVersion
        {
            get { return 1; }
        }

        /// If you require numeric columns selected in the table, indicate the number here.
        public int NumericColsRequired
        {
            get { return 0; }
        }

        /// This will made "What is a ..." text in teh dialog, as well as the tree node text.
        public string TaskDescription
        {
            get { return sTaskDescription; }
        }


        /// Does the task actually produce SAS code?
        public bool GeneratesSasCode
        {
            get { return true; }
        }


        /// Names that might be suitable for buttons.
        public string FriendlyName
        {
            get { return sFriendlyName; }

        }

        /// Internal statistical procs used. Due to license requirements.
        public string ProcsUsed
        {
            get { return ""; }
        }

        /// Part of the spec, but there is no dialog where this could be used.
        public string WhatIsDescription
        {
            get { return sWhatIsDescription; }
        }

        /// This is displayed in the status line when getting ready to run the custom task. It really serves no purpose.
        public string RunLog
        {
            get { return ""; }
        }

        /// Returns the data for the kind of output screen generated by this task.
        public OutputData OutputDataInfo(int Index, out string Source, out string Label)
        {
            Source = null;
            Label = null;
            return OutputData.None;

        }

        /// Returns a string filled with blanks if there is nothing else to return.
        public string SasCode
        {
            get
            {
                StringBuilder b = new StringBuilder();
                // The three option flags build the proc statement in fixed order; with all
                // defaults (summary on, no schedule, no graph) this emits just "proc loan;".
                // NOSUMMARYPRINT is added when the summary is off, the other two options only when
                // they are on.
                b.AppendFormat("proc loan{0}{1}{2};\r\n", bBasicInfo ? "" : " NOSUMMARYPRINT", bAmortTable ? " SCHEDULE" : "", bPayGraph ? " OUTSUM=work.pfj" : "");

                // Loan statements are appended in slot order, and an empty slot contributes
                // nothing, so gaps between filled slots simply close up.
                if (sLoan1Code.Length > 0)
                    b.Append(sLoan1Code);
                if (sLoan2Code.Length > 0)
                    b.Append(sLoan2Code);
                if (sLoan3Code.Length > 0)
                    b.Append(sLoan3Code);
                if (sLoan4Code.Length > 0)
                    b.Append(sLoan4Code);
                // A compare statement is always written; when comparison is off it carries
                // NOCOMPRINT instead of being dropped.
                if (bCompare)
                    b.Append("\tcompare;\r\n");
                else
                    b.Append("\tcompare NOCOMPRINT;\r\n");
                b.Append("\r\n");

                string sRet;
                // The embedded graph program is appended only when OUTSUM=work.pfj was added
                // above, since that is the data set the payoff graph reads.
                if (bPayGraph)
                {
                    // The resource name must match the assembly's embedded resource name exactly,
                    // including the namespace prefix.
                    string sPayGraphSas = Global.ReadFileFromAssembly("SAS.CustomTasks.LoanCompare.LoanCompare.sas");
                    sRet = b.ToString() + sPayGraphSas;
                }
                else
                    sRet = b.ToString();
                return sRet;

            }
        }

        public string Label
        {
            get
            {
                return sLabel;
            }
            set
            {
                sLabel = value;
            }
        }
        /// Normally 0 unless the task has special output. Then you must provide OutputDataInfo above to describe it.
        public int OutputDataCount
        {
            get { return 0; }
        }


        /// Saves the XML representation of the state of the task.
        private string WriteXML()
        {
            System.IO.StringWriter sw = new System.IO.StringWriter();
            System.Xml.XmlTextWriter xw = new System.Xml.XmlTextWriter(sw);

            // Element order here must match the order ReadXML reads them in, because the reader
            // reads each element in sequence.
            xw.WriteStartElement("LoanCompare");
            // Booleans are written through ToString, which gives "True" or "False", the exact text
            // ReadXML compares against.
            xw.WriteElementString("BasicInfoFlag", bBasicInfo.ToString());
            xw.WriteElementString("AmortTableFlag", bAmortTable.ToString());
            xw.WriteElementString("CompareFlag", bCompare.ToString());
            xw.WriteElementString("PayGraphFlag", bPayGraph.ToString());
            // The loan count, then each loan's code string and start date.
            xw.WriteElementString("NumLoans", iNumLoans.ToString());
            xw.WriteElementString("Loan1Code", sLoan1Code);
            xw.WriteElementString("Loan2Code", sLoan2Code);
            xw.WriteElementString("Loan3Code", sLoan3Code);
            xw.WriteElementString("Loan4Code", sLoan4Code);
            xw.WriteElementString("StartL1", System.Xml.XmlConvert.ToString(dtpStartL1, System.Xml.XmlDateTimeSerializationMode.RoundtripKind));
            xw.WriteElementString("StartL2", System.Xml.XmlConvert.ToString(dtpStartL2, System.Xml.XmlDateTimeSerializationMode.RoundtripKind));
            xw.WriteElementString("StartL3", System.Xml.XmlConvert.ToString(dtpStartL3, System.Xml.XmlDateTimeSerializationMode.RoundtripKind));
            xw.WriteElementString("StartL4", System.Xml.XmlConvert.ToString(dtpStartL4, System.Xml.XmlDateTimeSerializationMode.RoundtripKind));
            xw.WriteEndElement();
            xw.Close();

            return sw.ToString();
        }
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


        /// Read the task state from XML.
        private void ReadXML(string xml)
        {
            // A null or empty string leaves every field at its current value.
            if (xml != null && xml.Length > 0)
            {
                try
                {
                    System.IO.StringReader sr = new System.IO.StringReader(xml);
                    System.Xml.XmlTextReader xr = new System.Xml.XmlTextReader(sr);
                    // Clearing the resolver keeps the reader from resolving external resources
                    // referenced by the incoming XML.
                    xr.XmlResolver = null;

                    xr.ReadStartElement("LoanCompare");
                    // Any text other than exactly "True" reads as false, so a differently cased
                    // value turns the flag off.
                    bBasicInfo  = xr.ReadElementString("BasicInfoFlag") == "True" ? true : false;
                    bAmortTable = xr.ReadElementString("AmortTableFlag") == "True" ? true : false;
                    bCompare    = xr.ReadElementString("CompareFlag") == "True" ? true : false;
                    bPayGraph   = xr.ReadElementString("PayGraphFlag") == "True" ? true : false;
                    // A missing, reordered or non-numeric element throws here and the catch below
                    // swallows it, so fields assigned before the failure keep their new values
                    // while the rest keep their old ones.
                    iNumLoans   = Convert.ToInt32(xr.ReadElementString("NumLoans"));
                    sLoan1Code  = xr.ReadElementString("Loan1Code");
                    sLoan2Code  = xr.ReadElementString("Loan2Code");
                    sLoan3Code  = xr.ReadElementString("Loan3Code");
                    sLoan4Code  = xr.ReadElementString("Loan4Code");
                    dtpStartL1  = System.Xml.XmlConvert.ToDateTime(xr.ReadElementString("StartL1"), System.Xml.XmlDateTimeSerializationMode.RoundtripKind);
                    dtpStartL2  = System.Xml.XmlConvert.ToDateTime(xr.ReadElementString("StartL2"), System.Xml.XmlDateTimeSerializationMode.RoundtripKind);
                    dtpStartL3  = System.Xml.XmlConvert.ToDateTime(xr.ReadElementString("StartL3"), System.Xml.XmlDateTimeSerializationMode.RoundtripKind);
                    dtpStartL4  = System.Xml.XmlConvert.ToDateTime(xr.ReadElementString("StartL4"), System.Xml.XmlDateTimeSerializationMode.RoundtripKind);
                    xr.ReadEndElement();
                    xr.Close();

                }
                catch
                {
                }
            }
        }

        /// Graph the pay-off will be added to the SAS code.
        private bool _bPayGraph = false;
        public bool bPayGraph
        {
            get { return _bPayGraph; }
            set { _bPayGraph = value; }

        }

        /// Basic Information scree should be displayed.
        private bool _bBasicInfo = true;
        public bool bBasicInfo
        {
            get { return _bBasicInfo; }
            set { _bBasicInfo = value; }
        }

        /// he Amortization schedule for each loan will be produced if true.
        private bool _bAmortTable = false;
        public bool bAmortTable
        {
            get { return _bAmortTable; }
            set { _bAmortTable = value; }
        }


        /// The comparison of the loans will be printed if true.
        private bool _bCompare = true;
        public bool bCompare
        {
            get { return _bCompare; }
            set { _bCompare = value; }

        }

        /// The number of loans to be considered
        private int _iNumLoans = 0;
        /// <summary>
        /// This value is saved and restored, but SasCode does not read it; the output depends only
        /// on which loan code strings are non-empty.
        /// </summary>
        public int iNumLoans
        {
            get { return _iNumLoans; }
            set { _iNumLoans = value; }
        }

        /// SAS code for the first loan.
        private string _sLoan1Code = "";
        /// <summary>
        /// Each loan string must be a complete statement including its own line ending, because
        /// SasCode appends it verbatim.
        /// </summary>
        public string sLoan1Code
        {
            set { _sLoan1Code = value; }
            get { return _sLoan1Code; }
        }

        /// SAS code for the second loan
        private string _sLoan2Code = "";
        public string sLoan2Code
        {
            set { _sLoan2Code = value;}
            get { return _sLoan2Code; }
        }

        private string _sLoan3Code = "";
        public string sLoan3Code
        {
            set { _sLoan3Code = value; }
            get { return _sLoan3Code; }
        }

        private string _sLoan4Code = "";
        public string sLoan4Code
        {
            set { _sLoan4Code = value; }
            get { return _sLoan4Code; }
        }

        /// <summary>
        /// Start dates default to the time the task object is created, not the time it is run.
        /// </summary>
        private DateTime _dtpStartL1 = System.DateTime.Now;
        public DateTime dtpStartL1
        {
            set { _dtpStartL1 = value;}
            get { return _dtpStartL1;}
        }

        private DateTime _dtpStartL2 = System.DateTime.Now;
        public DateTime dtpStartL2
        {
            set { _dtpStartL2 = value;}
            get { return _dtpStartL2; }
        }

        private DateTime _dtpStartL3 = System.DateTime.Now;
        public DateTime dtpStartL3
        {
            set { _dtpStartL3 = value;}
            get { return _dtpStartL3; }
        }
        private DateTime _dtpStartL4 = System.DateTime.Now;
        public DateTime dtpStartL4
        {
            set { _dtpStartL4 = value; }
            get { return _dtpStartL4; }
        }

        public bool VisibleInManager
        {
            get { return true; }
        }
        #endregion
     }
}
