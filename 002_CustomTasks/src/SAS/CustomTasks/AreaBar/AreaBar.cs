/*
 * Implements an add-in task that gathers area bar chart settings through a dialog, keeps them in
 * private string fields, and turns them into SAS code for PROC GAREABAR. The host hands in a
 * consumer through Connect. Show copies the fields into AreaBarForm and copies edited values back
 * only when the user clicks OK. SasCode reads the same fields to build the program text. XmlState
 * saves and restores them as one fixed-order XML element, so a reopened task keeps its settings.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using SAS.Shared.AddIns;
using System.Text;

namespace SAS.CustomTasks.AreaBar
{
	public class AreaBar : ISASTask, ISASTaskDescription, ISASTaskAddIn
	{
		/// <summary>
		/// Set by Connect, cleared by Disconnect and passed to the form in Show; it is null until
		/// Connect is called.
		/// </summary>
		private ISASTaskConsumer consumer = null;
		private string  server = string.Empty;
		private string  library = string.Empty;
		private string  dataset = string.Empty;
		private string  category = string.Empty;
		private string  response = string.Empty;
		private string  width = string.Empty;
		/// <summary>
		/// wstat and rstat hold statistic keywords written after wstat= and rstat= in the generated
		/// code, and both start as SUM.
		/// </summary>
		private string  wstat = "SUM";
		private bool	bShowSubgroup = false;
		private string  subgroup = string.Empty;
		private string  rstat = "SUM";
		
		public AreaBar()
		{
		}
		#region ISASTask Members
		public bool VisibleInManager { get{ return true;}}
		public string AddInName{ get{return "Area Bar Chart";}}

		public void Disconnect(){consumer = null;}

		/// <summary>
		/// The returned count, 1, matches the length of the single-entry array placed in Items.
		/// </summary>
		public int Languages(out string[] Items)
		{
			string[] languages = {"en-US"};
			Items = languages;
			return 1;
		}

		public string AddInDescription{get{return "Area Bar Chart add-in example.";}}

		public bool Connect(ISASTaskConsumer Consumer)
		{
			consumer = Consumer;
			return true;
		}

		public string Language{set{}}
		public string ProductsRequired{ get{return "BASE";}}
		public bool StandardCategory{ get{ return false;}}
		public bool GeneratesListOutput{ get{return true;}}
		public string TaskName{ get{return "Area Bar Chart";}}
		public string Validation{ get{return "SAS Area Bar Chart Sample";}}
		public string TaskCategory { get{ return "SAS Custom Task";}}
		public string IconAssembly{ get{ return Assembly.GetExecutingAssembly().Location; }}
		public string Clsid{ get{ return "67E83B4E-4D3A-42b1-86A0-9E9223A5C92C";}}
		public ShowType TaskType{ get{return ShowType.Analysis;}}
		public bool RequiresData{ get{return true;}}
		public string IconName{ get{return "SAS.CustomTasks.AreaBar.AreaBarGraph.ico";}}
		public int MinorVersion{ get{return 0;}}
		public int MajorVersion{ get{return 1;}}
		public int NumericColsRequired{ get{return 0;}}
		#endregion

		#region ISASTaskDescription Members
		public string TaskDescription{get{return "Proc GAreaBar example.";}}
		public bool GeneratesSasCode{get{return true;}}
		public string FriendlyName{get{return "Area Bar Chart";}}
		public string ProcsUsed{get{return "PROC GAREABAR;";}}
		public string WhatIsDescription{get{return "Add some stuff here";}}
		public string ProductsOptional{get{return "";}}
		public string RunLog{ get{ return null;}}
		/// <summary>
		/// The getter serializes the current fields on every read, and the setter replaces them
		/// from the given XML.
		/// </summary>
		public string XmlState{ get{ return WriteXML(); } set { ReadXML(value); }}
		#endregion

		public void Terminate() {}
		public OutputData OutputDataInfo(int Index, out string Source, out string Label )
		{
			Source = null;
			Label = null;
			return OutputData.None;
		}



		public string SasCode
		{
			get 
			{
				StringBuilder codeBuilder = new StringBuilder();
				codeBuilder.Append("\n%let name=area;\n");
				codeBuilder.Append("goptions border;\n");
				codeBuilder.Append("goptions reset=global;\n");
				codeBuilder.Append("goptions cback=white;\n");
				codeBuilder.Append("goptions hsize=6in vsize=3in;\n");
				codeBuilder.Append("goptions colors=(cxffff99 cxccffcc cxccffff cxff99cc cxccccff cx00ccff);\n");
				codeBuilder.Append("\ntitle c=black \"Area Bar Chart\";\n");
				// Library and data set are joined with a period, so library WORK and data set
				// SALES give data=WORK.SALES.
				codeBuilder.AppendFormat("proc gareabar data={0};\n", library+'.'+dataset);
				string code = string.Empty;
				// Only the subgroup form uses placeholders {4} and {5}, so rstat and subgroup are
				// passed either way but ignored when bShowSubgroup is false.
				if(bShowSubgroup)
					code = "\tvbar {0}*{1} / sumvar={2} cframe=white wstat={3} rstat={4} discrete subgroup={5} des=\"\" name=\"&name\";\n" ;
				else
					code = "\tvbar {0}*{1} / sumvar={2} cframe=white wstat={3} discrete des=\"\" name=\"&name\";\n" ;
				
				// Arguments map by position: with category REGION, width UNITS, response SALES and
				// wstat SUM the line starts "vbar REGION*UNITS / sumvar=SALES cframe=white
				// wstat=SUM".
				codeBuilder.AppendFormat(code, category, width, response, wstat, rstat, subgroup);
				codeBuilder.Append("run;\n\n");
				codeBuilder.Append("quit;\n\n");
				return codeBuilder.ToString();
			}
		}

		

		public bool Initialize(){return true;}
		public ShowResult Show(IWin32Window Owner)
		{
			AreaBarForm frm = new AreaBarForm();
			frm.Consumer  = consumer;
			frm.CurrentServer = server;
			frm.Library = library;
			frm.DataSetName = dataset;
			frm.CategoryVar = category;
			frm.ResponseVar = response;
			frm.WidthVar = width;
			frm.WSTAT = wstat;
			frm.ShowSubgroup = bShowSubgroup;
			frm.SubgroupVar = subgroup;
			frm.RSTAT = rstat;

			DialogResult result = frm.ShowDialog(Owner);
			frm.Dispose();
			// Fields change only on OK, and the task then asks to run at once; any other dialog
			// result leaves every field as it was and returns Canceled.
			if(DialogResult.OK == result)
			{
				server = frm.CurrentServer;
				library = frm.Library;
				dataset = frm.DataSetName;
				category = frm.CategoryVar;
				response = frm.ResponseVar;
				width = frm.WidthVar ;
				wstat = frm.WSTAT;
				bShowSubgroup = frm.ShowSubgroup;
				subgroup = frm.SubgroupVar ;
				rstat = frm.RSTAT;   
				return ShowResult.RunNow;
			}
			else return ShowResult.Canceled;
		}

		public string Label
		{
			get{ return "AreaBarChart";}
			set {}
		}
		public int OutputDataCount{ get{return 0;}}
		/// <summary>
		/// Elements are written in the same order ReadXML expects, because the reader matches them
		/// one after another by name.
		/// </summary>
		private string WriteXML()
		{
			System.IO.StringWriter strWriter = new System.IO.StringWriter();
			System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(strWriter);

			xmlWriter.WriteStartElement("AreaBarChart");

			xmlWriter.WriteElementString("Server", server);
			xmlWriter.WriteElementString("Library", library);
			xmlWriter.WriteElementString("DataSet", dataset);
			xmlWriter.WriteElementString("Category", category);
			xmlWriter.WriteElementString("Response", response);
			xmlWriter.WriteElementString("Width", width);
			// An empty statistic is reset to SUM in the field itself, so the saved state and any
			// later SasCode both carry a keyword.
			wstat = wstat == string.Empty? "SUM" : wstat;
			xmlWriter.WriteElementString("SpecifyWidthAs", wstat);
			// XmlConvert writes the flag as "true" or "false", which ReadXML parses back with
			// XmlConvert.ToBoolean.
			xmlWriter.WriteElementString("ShowSubgroup", System.Xml.XmlConvert.ToString(bShowSubgroup));
			xmlWriter.WriteElementString("Subgroup", subgroup);
			rstat = rstat == string.Empty? "SUM" : rstat;
			xmlWriter.WriteElementString("SpecifySubgroupAs", rstat);
			xmlWriter.WriteEndElement();
			xmlWriter.Close();

			return strWriter.ToString();
		}

		private void ReadXML(string xml)
		{
			// Null or empty input leaves all current settings unchanged.
			if(xml != null && xml.Length > 0)
			{
				try
				{
					System.IO.StringReader strReader = new System.IO.StringReader(xml);
					System.Xml.XmlTextReader xmlReader = new System.Xml.XmlTextReader(strReader);
					// With no resolver, external resources referenced by the XML are not fetched
					// while reading.
					xmlReader.XmlResolver = null;
					// Each ReadElementString call requires the next element to have exactly that
					// name. A missing, renamed or reordered element throws, and the empty catch
					// swallows it. Fields read before the failure keep their new values, and the
					// rest keep their old ones.
					xmlReader.ReadStartElement("AreaBarChart");
					server = xmlReader.ReadElementString("Server");
					library = xmlReader.ReadElementString("Library");
					dataset = xmlReader.ReadElementString("DataSet");
					category = xmlReader.ReadElementString("Category");
					response = xmlReader.ReadElementString("Response");
					width = xmlReader.ReadElementString("Width");
					wstat = xmlReader.ReadElementString("SpecifyWidthAs");
					// XmlConvert.ToBoolean accepts "true", "false", "1" or "0". Any other text
					// throws and ends the read here.
					bShowSubgroup = System.Xml.XmlConvert.ToBoolean(xmlReader.ReadElementString("ShowSubgroup"));
					subgroup = xmlReader.ReadElementString("Subgroup");
					rstat = xmlReader.ReadElementString("SpecifySubgroupAs");
					xmlReader.ReadEndElement();
					xmlReader.Close();
				}
				catch{}
			}
		}

	}
}
