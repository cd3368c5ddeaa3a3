using System;
using System.IO;
using System.Xml;

using SAS.Shared.AddIns;

namespace EGAddin.ClassicHat
{
	/// <summary>
	/// Task that produces fixed DATA step and G3D code for a surface plot; its only setting is
	/// hatsize.
	/// </summary>
	public class ClassicHat : ISASTask
	{
		#region Member data

		// Member data that maintains current option settings between uses.
		private int hatsize = 5;	// For the ClassicHat form's HatSize option.

		#endregion

		#region Constructor

		public ClassicHat()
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
				return "Classic Hat";
			}
		}

		public void Disconnect()
		{
			// No local variables need to be reset, and there is nothing special.
			//  This method does not return a value.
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
				return "A very simple add-in example.";
			}
		}


		/// <summary>
		/// No consumer is kept, because the generated code depends only on hatsize.
		/// </summary>
		public bool Connect(ISASTaskConsumer Consumer)
		{
			// This method normally sets the value of a local ISASTaskConsumer value called
			//  consumer to Consumer, and then returns true.
			// But since this method allows access to all SAS details, and we don't need
			//  any details to produce fixed output, we don't store anything, just 
			//   return true.

			return true;
		}

		public string Language
		{
			set
			{
				// Not required by this instance.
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
				return "Classic Hat";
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
				return "9f5ee3b1-1057-44c3-b57d-57c1c29f5a0a";
			}
		}

		public ShowType TaskType
		{
			get
			{
				// Choosing this setting will make the task also show up in the "SAS Tasks" menu.
				//   This will also make it available from the short cut bar.

				return ShowType.SASTask;
			}
		}

		public bool RequiresData
		{
			get
			{
				// For this add-in, EG data can be used as input; the user doesn't have to use it.
				return false;
			}
		}

		public string IconName
		{
			get
			{
				return "EGAddin.ClassicHat.SurfaceGraph.ico";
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
				return 0;	// The task doesn't require any numeric columns to be selected.
			}
		}

		public string TaskDescription
		{
			get
			{
				return "The classic hat example from SAS.";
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
				return "Classic Hat";
			}
		}

		public string ProcsUsed
		{
			get
			{
				return "DATA step; G3D";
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
				return "";	// No chance of another product being used.
			}
		}

		public string RunLog
		{

			// Read-only value. Task can write the contents of the SAS log when the code was run.
			//  ClassicHat doesn't use this property, so it returns a null value.
			get
			{
				return null;
			}
		}

		public string XmlState
		{
			// Used by EG to get and set the prefernces for the add-in. The state of the
			//  ClassicHat is an XML string holding the hat size.
			get
			{
				// Retrieve the state of the hat form.
				return WriteXML();		// For this add-in, it's the XML form of HatSize.
			}
			set
			{
				ReadXML(value);					// The state is in Value, as an XML string.
			}
		}

		public void Terminate()
		{
			// This method is included in case a class uses a timer or a 
			//  thread that has not completed normally. However, in this simple task
			//   it is not used.
			return;
		}

		public OutputData OutputDataInfo(int Index, out string Source, out string Label)
		{
			// Output data are not returned, since none are created or maintained.

			Source = null;	// Required for successful compile, set to null as well.
			Label = null;
			return OutputData.None;
		}

		public string SasCode
		{
			get
			{
				// Returns a string of SAS code based on the current value of hatsize.
				System.Text.StringBuilder code = new System.Text.StringBuilder();

				code.Append("data hat;\n");
				// The grid runs from -hatsize to hatsize in steps of .5 on each axis; with the
				// default of 5, that is 21 values per axis and 441 points.
				code.AppendFormat("\tdo x = -{0} to {0} by .5;\n", hatsize);
				code.AppendFormat("\t\tdo y = -{0} to {0} by .5;\n", hatsize);
				// Because z depends only on the distance from the origin, the surface is symmetric
				// about the z axis.
				code.Append("\t\tz = sin(sqrt(y*y + x*x));\n");
				code.Append("\t\toutput;\n");
				code.Append("\tend;\n");
				code.Append("end;\n");
				// The plot runs on the data set hat built by the DATA step above.
				code.Append("proc g3d; plot y*x=z; run;\n");

				return code.ToString();
			}
		}

		public bool Initialize()
		{
			return true;
		}

		public ShowResult Show(System.Windows.Forms.IWin32Window Owner)
		{
			// Instantiate the form and pass in the current hat size.
			ClassicHatForm classichatForm = new ClassicHatForm();
			classichatForm.HatSize = hatsize;

			// A cancelled dialog leaves hatsize unchanged.
			if (classichatForm.ShowDialog(Owner) == System.Windows.Forms.DialogResult.OK)
			{
				hatsize = classichatForm.HatSize;
				classichatForm.Dispose();
				return ShowResult.OK;
			}
			else
			{
				classichatForm.Dispose();
				return ShowResult.Cancel;	// Dialog was cancelled.
			}
		}

		public string Label
		{
			get
			{
				return "Classic Hat";	// Output data does not use labels in this add-in (never called).
			}
			set
			{
				// Output data does not use labels in this add-in; do nothing.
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

		// This method writes an XML tree from the add-ins parameters.
		private string WriteXML()
		{
			// The add-in's current data values are written to an XML string to save and restore
			// the settings for the next time the task is used.
			
			// Use a StringWriter and an XmlWriter to write our own output stream. Since it is encoded in
			// UTF-16, we need to use the StringWriter which handles the conversions.
			StringWriter swOut = new StringWriter();
			XmlTextWriter writer = new XmlTextWriter(swOut);

			writer.WriteStartElement("ClassicHat");   // root element

			// The element name Size must match the one ReadXML reads.
			writer.WriteElementString("Size", System.Xml.XmlConvert.ToString(hatsize));

			writer.WriteEndElement();

			// close up our writer and return the string
			writer.Close();

			return swOut.ToString();
        }

		/// <summary>
		/// Empty or malformed state leaves hatsize at its current value, because the error is
		/// caught and ignored.
		/// </summary>
		private void ReadXML(string xml)
		{
			// parse some xml and set up our option values.

			if (xml != null && xml.Length > 0)
			{
				try
				{
					// we use a string reader, which reads directly from the .NET string.
					StringReader sr = new StringReader(xml);

					// now a simple xml text reader
					XmlTextReader tr = new XmlTextReader(sr);
				
					// read the hat element and move down a level
					tr.ReadStartElement("ClassicHat");

					// now read each element and convert it's text value to what we need
					hatsize = System.Xml.XmlConvert.ToInt32(tr.ReadElementString("Size"));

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
