#region Using declarations
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Linq;
using System.Reflection;
using SAS.Shared.AddIns;
#endregion
namespace SAS.CustomTasks.MergeData
{
	/// <summary>
	/// This custom task uses the SAS DATA step to merge data sets 
	/// using a simple matched merge.
	/// </summary>
	/// 

  public class MergeDataTask : ISASTaskAddIn, ISASTaskDescription, ISASTask 
  {
    #region Task specific class variables
    /// <summary>
    /// The numeric values are never written out; WriteXML stores the member name, so renaming a
    /// member breaks saved settings while renumbering does not.
    /// </summary>
    public enum eMergeType
    {
      CommonVariable = 0, 
      DatasetOrder = 1, 
      MasterAndTransaction = 2,
      CommonVariableMergeOutputMatches = 3
    };
    #endregion

    #region Basic Task member variables
    private string sLabel = "Merge Data";
    private string sAddInName = "Merge Data";
    private string sAddInDescription = "Merge Data";
    private string sProductsReq = "BASE";
    private string sProductsOpt = "";
    private string sTaskName = "Merge Data";
    private string sCategory = "SAS Custom Task";
    private string sTaskDescription = "Merge Data";
    private string sFriendlyName = "Merge Data";
    private string sWhatIsDescription = "The MergeData Custom Example Task uses the SAS DATA step to accomplish simple match merges.";
    private ISASTaskConsumer consumer = null;
    #endregion

    #region Task specific member variables
    private string _sID = "";
    private string _sOutputServer = "LOCAL";
    private string _sOutputLibrary = "WORK";
    private string _sOutputMemberName = "MERGEDATA";
    /// <summary>
    /// Used until ReadXML or the dialog sets another type.
    /// </summary>
    private eMergeType _eMergeType = eMergeType.CommonVariable;
    private bool _bShowOutputResults = true;
    #endregion

    public MergeDataTask()
    {
    }

    #region ISASTaskAddin methods and properties
    /// <summary>
    /// Allow the task to show up in the Task Manager
    /// </summary>
    public bool VisibleInManager
    {
      get
      {
        return true;
      }
    }

    /// <summary>
    /// Name of the task.  Same as Friendly Name
    /// </summary>
    public string AddInName
    {
      get
      {
        return sAddInName;
      }
    }

    /// <summary>
    /// Called when the Add-in is no longer needed, 
    /// meaning when the user had performed his work with the Add-in, 
    /// and he doesn't expect to need the Add-in again until he restarts one of the applications. 
    /// </summary>
    public void Disconnect()
    {
      consumer = null;
    }

    /// <summary>
    /// Returns the number of languages supported by the Add-in, 
    /// in unicode format as defined by the W3C. 
    /// </summary>
    /// <param name="Items">A dummy ByRef parameter that is filled in by the Add-in with the ISO notation of the languages in which the task label, standard reports and error messages are available.</param>
    /// <returns>The number of languages supported by the Add-in</returns>
    public int Languages(out string[] Items)
    {
      Items = new string[1];
      Items[0] = "en-US";
      return 1;
    }

    /// <summary>
    /// Description of the Add-In
    /// </summary>
    public string AddInDescription
    {
      get
      {
        return sAddInDescription;
      }
    }

    /// <summary>
    /// Connects the Add-in to the Enterprise Guide software. 
    /// </summary>
    /// <param name="Consumer">The ISASTaskconsumer that is handshaking with the Add-in. Use this to call back to Enterprise Guide.</param>
    /// <returns>True if the task successfully connected.</returns>
    public bool Connect(ISASTaskConsumer Consumer)
    {
      consumer = Consumer;
      return true;
    }

    /// <summary>
    /// Sets the language of the task.
    /// </summary>
    public string Language
    {
      set
      {
      }
    }

    /// <summary>
    /// Any plugins or products that must be present to run the task.
    /// </summary>
    public string ProductsRequired
    {  	
      get
      {
        return sProductsReq;
      }
    }
    #endregion 

    #region ISASTaskDescription methods and properties
    /// <summary>
    /// If true, this task appears in the Add Task dialog in the
    /// standard category specified in the Category member.
    /// </summary>
    public bool StandardCategory
    {
      get
      {
        return false;
      }
    }

    /// <summary>
    /// If TRUE the task generates output that will appear in the
    /// Results tab
    /// </summary>
    public bool GeneratesListOutput
    {
      get
      {
        return true;
      }
    }

    /// <summary>
    /// Gets the name of the task
    /// </summary>
    public string TaskName
    {
      get
      {
        return sTaskName;
      }
    }

    /// <summary>
    /// Task Validation is not used
    /// </summary>
    public string Validation
    {
      get
      {
        return "";
      }
    }

    /// <summary>
    /// Category under which this task appears in the
    /// task menu of Enterprise Guide.  Only used for StandardCategory
    /// tasks.
    /// </summary>
    public string TaskCategory
    {
      get
      {
        return sCategory;
      }
    }

    /// <summary>
    /// Task Icon is stored as an embedded resource in the
    /// same assembly as the task class
    /// </summary>
    public string IconAssembly
    {
      get
      {
        return Assembly.GetExecutingAssembly().Location;
      }
    }

    /// <summary>
    /// The Clsid of the task class.  This is the Guid value
    /// that is attributed to the class.
    /// </summary>
    public string Clsid
    {
      get
      {
        return "4B87FDC1-66AB-46D4-9A44-69693C381F99";
      }
    }

    /// <summary>
    /// Determines if task will execute only outside Enterprise Guide
    /// or has the capability of executing both inside and outside EG.
    /// </summary>
    public ShowType TaskType
    {
      get
      {
        return ShowType.Dual;
      }
    }

    /// <summary>
    /// Flag to specifiy if task requires data.
    /// </summary>
    public bool RequiresData
    {
      get
      {
        return false;
      }
    }

    /// <summary>
    /// Name of the resource that holds the task icon
    /// </summary>
    public string IconName
    {
      get
      {
        return "SAS.CustomTasks.MergeData.MergeDataTask.ico";
      }
    }

    /// <summary>
    /// Task version minor number
    /// </summary>
    public int MinorVersion
    {
      get
      {
        return 0;
      }
    }

    /// <summary>
    /// Task version major number
    /// </summary>
    public int MajorVersion
    {
      get
      {
        return 1;
      }
    }

    /// <summary>
    /// The number of numeric variables that are required by the 
    /// task is stored in this property.
    /// </summary>
    public int NumericColsRequired
    {
      get
      {
        return 0;
      }
    }

    /// <summary>
    /// Detailed task description that appears on the right-click
    /// Description item in the Enterproise Guide Task Gallery 
    /// </summary>
    public string TaskDescription
    {
      get
      {
        return sTaskDescription;
      }
    }

    /// <summary>
    /// Flag to specify if the task generates SAS code.
    /// </summary>
    public bool GeneratesSasCode
    {
      get
      {
        return true;
      }
    }

    /// <summary>
    /// Short description of the task 
    /// </summary>
    public string FriendlyName
    {
      get
      {
        return sFriendlyName;
      }
    }

    /// <summary>
    /// List of procs used by the task.  If a proc
    /// is not licensed, the task will not appear in 
    /// the Task Menu.
    /// </summary>
    public string ProcsUsed
    {
      get
      {
        return "";
      }
    }

    /// <summary>
    /// The "What is ..." text that appears on the right-click
    /// description item in the Enterproise Guide Task Gallery 
    /// </summary>
    public string WhatIsDescription
    {
      get
      {
        return sWhatIsDescription;
      }
    }

    /// <summary>
    /// Stores any products that may or may not
    /// be present depending on what task
    /// the user selects.
    /// </summary>
    public string ProductsOptional
    {
      get
      {
        return sProductsOpt;
      }
    }

    /// <summary>
    /// Returns the entire task log
    /// </summary>
    public string RunLog
    {
      get
      {
        return "";
      }
    }

    /// <summary>
    /// Holds the XML for rebuilding the task dialog.  This
    /// task state string is saved and stored in Enterprise
    /// Guide projects.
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
    #region ISASTask methods and properties
    /// <summary>
    /// Terminate the task
    /// </summary>
    public void Terminate()
    {
    }

    /// <summary>
    /// Displays information about the results generated by the task.
    /// Since this task only uses the native interface methods, which
    /// already register output data with EG, we just return None because
    /// no extra work is required here.
    /// </summary>
    /// <param name="Index"></param>
    /// <param name="Source"></param>
    /// <param name="Label"></param>
    /// <returns></returns>
    public OutputData OutputDataInfo(int Index, out string Source, out string Label)
    {
      // The same single output table is reported for any Index, which matches OutputDataCount
      // always returning 1.
      Source = sOutputLibrary + "." + sOutputMemberName;
      Label = "Merged " + sOutputLibrary + "." + sOutputMemberName;
      // None tells the host there is nothing extra to register for this output.
      return OutputData.None;
    }

    /// <summary>
    /// Builds a string that contains the SAS code generated for this task
    /// </summary>
    public string SasCode
    {
      get
      {
        StringBuilder sb = new StringBuilder();

        // The first three branches share the same macro header and PROC SORT steps and differ only
        // in the DATA step; a change to one header usually belongs in all of them.
        if (MergeType == eMergeType.CommonVariable)
        {
          // Input tables come only through ISASTaskConsumer2; with any other consumer or none
          // every branch adds nothing and the code is an empty string.
          ISASTaskConsumer2 consumer2 = consumer as ISASTaskConsumer2;
          if (consumer2 != null)
          {
            int numberOfDataSets = consumer2.InputData.Length;
            for (int i = 0; i < numberOfDataSets; i++)
            {
              // Each table gets its own macro variable, numbered from 1; with three inputs the
              // names are _DS1, _DS2 and _DS3.
              sb.Append(string.Format("%let _DS{0}={1};\r\n", i + 1, consumer2.InputData[i].File));
            }
            // sID is put into the code as given, so an empty ID leaves BY with no variable and the
            // generated code will not run.
            sb.Append(string.Format("%let _ID={0};\r\n%let _OUTLIBRARY={1};\r\n%let _OUTMEMNAME={2};\r\n", sID, sOutputLibrary, sOutputMemberName));
            sb.Append("\r\n");

            sb.Append("/* ------------------------------------------------------------------- \r\n");
            sb.Append("\t  Sort the data by the common ID variable... \r\n");
            sb.Append("------------------------------------------------------------------- */ \r\n");
            sb.Append("\r\n");

            // MERGE with BY needs every input sorted by the key, so each table is sorted into its
            // own WORK copy and the inputs stay unchanged.
            for (int i = 0; i < numberOfDataSets; i++)
            {
              sb.Append(string.Format("PROC SORT DATA=&_DS{0} \r\n", i + 1));
              sb.Append(string.Format("\tOUT=WORK.SORTSortedDS{0}(LABEL=\"Sorted &_DS{0}\");\r\n", i + 1));
              sb.Append("\tBY &_ID; \r\n");
              sb.Append("RUN; \r\n");
              sb.Append("\r\n");
            }

            sb.Append("/* ------------------------------------------------------------------- \r\n");
            sb.Append("\tMerge the Data... \r\n");
            sb.Append("------------------------------------------------------------------- */ \r\n");
            sb.Append("\r\n");

            //  DATA RESULT;
            //	  MERGE X Y;
            //	  BY ID;		    
            //  RUN;
            sb.Append("DATA &_OUTLIBRARY..&_OUTMEMNAME; \r\n");
            sb.Append("\tMERGE");
            // Tables go into MERGE in input order; where they share a column name that is not the
            // key, the later table's value is the one kept.
            for (int i = 0; i < numberOfDataSets; i++)
            {
              sb.Append(string.Format(" WORK.SORTSortedDS{0}", i + 1));
            }
            sb.Append("; \r\n");
            sb.Append("\tBY &_ID; \r\n");
            sb.Append("RUN; \r\n");
            sb.Append("\r\n");

            // The print step is the only listing output and is left out when the user turns
            // results off.
            if (bShowOutputResults == true)
            {
              sb.Append("/* ------------------------------------------------------------------- \r\n");
              sb.Append("\tShow the merged data... \r\n");
              sb.Append("------------------------------------------------------------------- */ \r\n");
              sb.Append("\r\n");
              sb.Append("PROC PRINT DATA=&_OUTLIBRARY..&_OUTMEMNAME NOOBS; \r\n");
              sb.Append("RUN; \r\n");
            }
            
          }
        }
        else if (MergeType == eMergeType.CommonVariableMergeOutputMatches)
        {
          ISASTaskConsumer2 consumer2 = consumer as ISASTaskConsumer2;
          if (consumer2 != null)
          {
            int numberOfDataSets = consumer2.InputData.Length;
            for (int i = 0; i < numberOfDataSets; i++)
            {
              sb.Append(string.Format("%let _DS{0}={1};\r\n", i + 1, consumer2.InputData[i].File));
            }
            sb.Append(string.Format("%let _ID={0};\r\n%let _OUTLIBRARY={1};\r\n%let _OUTMEMNAME={2};\r\n", sID, sOutputLibrary, sOutputMemberName));
            sb.Append("\r\n");

            sb.Append("/* ------------------------------------------------------------------- \r\n");
            sb.Append("\t  Sort the data by the common ID variable... \r\n");
            sb.Append("------------------------------------------------------------------- */ \r\n");
            sb.Append("\r\n");

            for (int i = 0; i < numberOfDataSets; i++)
            {
              sb.Append(string.Format("PROC SORT DATA=&_DS{0} \r\n", i + 1));
              sb.Append(string.Format("\tOUT=WORK.SORTSortedDS{0}(LABEL=\"Sorted &_DS{0}\");\r\n", i + 1));
              sb.Append("\tBY &_ID; \r\n");
              sb.Append("RUN; \r\n");
              sb.Append("\r\n");
            }

            sb.Append("/* ------------------------------------------------------------------- \r\n");
            sb.Append("\tMerge the Data...\t\t\t\t\t\t\t\t\t\t\t\t\t\r\n");
            sb.Append("\tThe IN= variable is a boolean flag that resets when a BY-Group\t\t\r\n");
            sb.Append("\tchanges. To output only matches from the MERGE, test for the\t\t\r\n");
            sb.Append("\tcondition that the current BY-Group is found in all data sets.\t\t\r\n");
            sb.Append("------------------------------------------------------------------- */ \r\n");
            sb.Append("\r\n");

            //  DATA RESULT;
            //	  MERGE X Y;
            //	  BY ID;		    
            //  RUN;
            sb.Append("DATA &_OUTLIBRARY..&_OUTMEMNAME; \r\n");
            sb.Append("\tMERGE");
            for (int i = 0; i < numberOfDataSets; i++)
            {
              // Each table gets an IN= flag named after its position, so IN2 belongs to
              // WORK.SORTSortedDS2.
              sb.Append(string.Format(" WORK.SORTSortedDS{0} (IN=IN{0})", i + 1));
            }
            sb.Append("; \r\n");
            sb.Append("\tBY &_ID; \r\n");
            // This builds a chain of ANDs over every flag; with three tables it reads "IF IN1 and
            // IN2 and IN3;", so a row is kept only when its key is in all of them.
            sb.Append("\tIF");
            for (int i = 0; i < numberOfDataSets - 1; i++)
            {
              sb.Append(string.Format(" IN{0} and", i + 1));
            }
            // The last flag is added outside the loop so no "and" trails it; with no input tables
            // this gives "IF IN0;".
            sb.Append(string.Format(" IN{0}; \r\n", numberOfDataSets));
            sb.Append("RUN; \r\n");
            sb.Append("\r\n");

            if (bShowOutputResults == true)
            {
              sb.Append("/* ------------------------------------------------------------------- \r\n");
              sb.Append("\tShow the merged data... \r\n");
              sb.Append("------------------------------------------------------------------- */ \r\n");
              sb.Append("\r\n");
              sb.Append("PROC PRINT DATA=&_OUTLIBRARY..&_OUTMEMNAME NOOBS; \r\n");
              sb.Append("RUN; \r\n");
            }
            
          }
        }
        else if (MergeType == eMergeType.MasterAndTransaction)
        {
          ISASTaskConsumer2 consumer2 = consumer as ISASTaskConsumer2;
          if (consumer2 != null)
          {
            int numberOfDataSets = consumer2.InputData.Length;
            for (int i = 0; i < numberOfDataSets; i++)
            {
              sb.Append(string.Format("%let _DS{0}={1};\r\n", i + 1, consumer2.InputData[i].File));
            }
            sb.Append(string.Format("%let _ID={0};\r\n%let _OUTLIBRARY={1};\r\n%let _OUTMEMNAME={2};\r\n", sID, sOutputLibrary, sOutputMemberName));
            sb.Append("\r\n");

            sb.Append("/* ------------------------------------------------------------------- \r\n");
            sb.Append("\t  Sort the data by the common ID variable... \r\n");
            sb.Append("------------------------------------------------------------------- */ \r\n");
            sb.Append("\r\n");

            for (int i = 0; i < numberOfDataSets; i++)
            {
              sb.Append(string.Format("PROC SORT DATA=&_DS{0} \r\n", i + 1));
              sb.Append(string.Format("\tOUT=WORK.SORTSortedDS{0}(LABEL=\"Sorted &_DS{0}\");\r\n", i + 1));
              sb.Append("\tBY &_ID; \r\n");
              sb.Append("RUN; \r\n");
              sb.Append("\r\n");
            }

            sb.Append("/* ------------------------------------------------------------------- \r\n");
            sb.Append("\tMerge the Data... \r\n");
            sb.Append("------------------------------------------------------------------- */ \r\n");
            sb.Append("\r\n");

            //  DATA RESULT;
            //	  INMASTER=0;
            //	  MERGE X (IN=INMASTER) Y;
            //	  BY ID;
            //	  IF INMASTER;		    
            //  RUN;
            sb.Append("DATA &_OUTLIBRARY..&_OUTMEMNAME; \r\n");
            // INMASTER is set to 0 before MERGE so the IF test below is false whenever the current
            // key has no row in the master table.
            sb.Append("\tINMASTER=0;\r\n");
            sb.Append("\tMERGE");
            // Only the first input table is the master, so the order of the inputs decides which
            // table controls the rows kept.
            sb.Append(string.Format(" {0}(IN=INMASTER)", "WORK.SORTSortedDS1"));
            // Starting at 1 skips the master, which was added above with its IN= option.
            for (int i = 1; i < numberOfDataSets; i++)
            {
              sb.Append(string.Format(" WORK.SORTSortedDS{0}", i + 1));
            }
            sb.Append("; \r\n");
            sb.Append("\tBY &_ID; \r\n");
            sb.Append("\tIF INMASTER; \r\n");
            sb.Append("RUN; \r\n");
            sb.Append("\r\n");

            if (bShowOutputResults == true)
            {
              sb.Append("/* ------------------------------------------------------------------- \r\n");
              sb.Append("\tShow the merged data... \r\n");
              sb.Append("------------------------------------------------------------------- */ \r\n");
              sb.Append("\r\n");
              sb.Append("PROC PRINT DATA=&_OUTLIBRARY..&_OUTMEMNAME NOOBS; \r\n");
              sb.Append("RUN; \r\n");
            }
          }
        }
        else
        {
          // Any other type is handled as a merge by table order: no key, no sort, just row by row
          // pairing.
          ISASTaskConsumer2 consumer2 = consumer as ISASTaskConsumer2;
          if (consumer2 != null)
          {
            int numberOfDataSets = consumer2.InputData.Length;
            for (int i = 0; i < numberOfDataSets; i++)
            {
              sb.Append(string.Format("%let _DS{0}={1};\r\n", i + 1, consumer2.InputData[i].File));
            }
            // No _ID is set because a merge without BY does not use one.
            sb.Append(string.Format("%let _OUTLIBRARY={0};\r\n%let _OUTMEMNAME={1};\r\n", sOutputLibrary, sOutputMemberName));

            sb.Append("/* ------------------------------------------------------------------- \r\n");
            sb.Append("\tMerge the Data... \r\n");
            sb.Append("------------------------------------------------------------------- */ \r\n");
            sb.Append("\r\n");

            //    DATA TEST;
            //	    MERGE ONE TWO;
            //    RUN;
            sb.Append("DATA &_OUTLIBRARY..&_OUTMEMNAME; \r\n");
            sb.Append("\tMERGE");
            for (int i = 0; i < numberOfDataSets; i++)
            {
              // The inputs are merged as they are, unsorted, since rows are joined by position
              // rather than by key.
              sb.Append(string.Format(" &_DS{0}", i + 1));
            }
            sb.Append("; \r\n");
            sb.Append("RUN; \r\n");
            sb.Append("\r\n");

            if (bShowOutputResults == true)
            {
              sb.Append("/* ------------------------------------------------------------------- \r\n");
              sb.Append("\tShow the merged data... \r\n");
              sb.Append("------------------------------------------------------------------- */ \r\n");
              sb.Append("\r\n");
              sb.Append("PROC PRINT DATA=&_OUTLIBRARY..&_OUTMEMNAME NOOBS; \r\n");
              sb.Append("RUN; \r\n");
            }
          }
        }

        return sb.ToString();
      }
    }

	/// <summary>
	/// Called each time the task is opened up
	/// </summary>
	/// <returns></returns>
	public bool Initialize()
	{
    // Initialize the output table name to a non-existent name
    // This guarentees that the output SAS file won't be overwritten
    // if you execute the task and then select Code from the
    // SAS Add-Ins menu
    Random rand = new Random();
    // A random suffix from 1000 to 99999 makes a clash with an existing table unlikely but not
    // impossible. Reading saved settings replaces it.
    sOutputMemberName = "MERGEDATA" + rand.Next(1000, 100000).ToString();
    return true;
	}

    /// <summary>
    /// Shows the task dialog
    /// </summary>
    /// <param name="Owner">Owner of the task dialog</param>
    /// <returns></returns>
    public ShowResult Show(IWin32Window Owner)
    {
      MergeDataTaskForm form = new MergeDataTaskForm();
      form.Text = sLabel;
      form.Consumer = consumer;
      form.taskModel = this;
      // Whether OK or Cancel, the form is disposed once closed.
      DialogResult result = form.ShowDialog(Owner);
      form.Dispose();
      if (result == DialogResult.OK)
      {
        return ShowResult.OK;
      }
      else
      {
        return ShowResult.Cancel;
      }
    }
    #endregion

    /// <summary>
    /// This property label can be changed for Code Only Tasks
    /// to change the label on the IDE menu.
    /// </summary>
    public string Label
    {
      get
      {
        return(sLabel);
      }
      set
      {
        sLabel = value;
      }
    }

    // This function returns the number of output data items
    // that this task generates.  If EG requests the names of these
    // data sets after running the task via a PC Files Server,
    // this is how many calls EG will make, asking for the name
    // of each data set via calls to the Task's OutputDataInfo() method.
    public int OutputDataCount
    {
      get
      {
        // This must agree with OutputDataInfo, which describes one table only.
        return 1;
      }
    }

    #region Task specific methods and properties

    public string sID
    {
      get
      {
        return _sID;
      }
      set
      {
        _sID = value;
      }
    }
    
    public string sOutputServer
    {
      get
      {
        return _sOutputServer;
      }
      set
      {
        _sOutputServer = value;
      }
    }
    
    public string sOutputLibrary
    {
      get
      {
        return _sOutputLibrary;
      }
      set
      {
        _sOutputLibrary = value;
      }
    }
    
    public string sOutputMemberName
    {
      get
      {
        return _sOutputMemberName;
      }
      set
      {
        _sOutputMemberName = value;
      }
    }
  
    public eMergeType MergeType
    {
      get
      {
        return _eMergeType;
      }
      set
      {
        // Writing the same value has no effect, and no other action runs on change.
        if (value != _eMergeType)
        {
          _eMergeType = value;
        }
      }
    }

    public bool bShowOutputResults
    {
      get
      {
        return _bShowOutputResults;
      }
      set
      {
        _bShowOutputResults = value;
      }
    }
    #endregion

    #region data serialization methods
    private string WriteXML()
    {
      // The order of these elements is part of the saved format: ReadXML reads them in this exact
      // order, so a new field must be added to both methods in the same place.
      StringWriter writer = new StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(writer);

      xmlWriter.WriteStartElement("MergeDataTask");
      xmlWriter.WriteElementString("ID", sID);
      xmlWriter.WriteElementString("OutputServer", sOutputServer);
      xmlWriter.WriteElementString("OutputLibrary", sOutputLibrary);
      xmlWriter.WriteElementString("OutputMemberName", sOutputMemberName);
      // The flag is written in upper case because ReadXML tests only for "TRUE".
      xmlWriter.WriteElementString("OutputResults", bShowOutputResults.ToString().ToUpper());
      // The enum member name is stored rather than its number.
      xmlWriter.WriteElementString("MergeType", MergeType.ToString());
      xmlWriter.WriteEndElement();

      xmlWriter.Close();

      return writer.ToString();
    }

    private void ReadXML(string xml)
    {
      // A null or empty state leaves every setting as it is, including the random output name.
      if (xml != null && xml.Length > 0)
      {
        try
        {
          // Put the string "xml" into a XmlTextReader.
          StringReader reader = new StringReader(xml);
          XmlTextReader xmlReader = new XmlTextReader(reader);
          // DTDs are rejected and no resolver is set, so reading saved state never fetches outside
          // content.
          xmlReader.DtdProcessing = DtdProcessing.Prohibit;
          xmlReader.XmlResolver = null;

          // Read values from the reader that exactly correspond
          // to the writing code in WriteXML().
          xmlReader.ReadStartElement("MergeDataTask");
          sID = xmlReader.ReadElementString("ID");
          sOutputServer = xmlReader.ReadElementString("OutputServer");
          sOutputLibrary = xmlReader.ReadElementString("OutputLibrary");
          sOutputMemberName = xmlReader.ReadElementString("OutputMemberName");
          string sOutResults = xmlReader.ReadElementString("OutputResults");
          // Any value other than "TRUE", including lower case, turns output results off.
          if (sOutResults == "TRUE")
            bShowOutputResults = true;
          else
            bShowOutputResults = false;

          // An unknown or missing merge type name falls back to DatasetOrder rather than raising
          // an error.
          string sTemp = xmlReader.ReadElementString("MergeType");
          if (sTemp == "CommonVariable")
            MergeType = eMergeType.CommonVariable;
          else if (sTemp == "CommonVariableMergeOutputMatches")
            MergeType = eMergeType.CommonVariableMergeOutputMatches;
          else if (sTemp == "MasterAndTransaction")
            MergeType = eMergeType.MasterAndTransaction;
          else
            MergeType = eMergeType.DatasetOrder;

          // Any read error jumps to the empty catch, so fields read before the error keep their
          // new values and the rest keep their old ones.
          xmlReader.ReadEndElement();

          // Clean up.
          xmlReader.Close();
        }

        catch 
        {
        }
      }
    }
    #endregion
  }
}
