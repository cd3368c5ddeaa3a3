/*
 * Produces a DATA step whose card lines hold a life expectancy table fetched from a web service
 * for a chosen age and gender. Show edits age, gender and the report flag through a
 * LifeExpectancyForm. Reading SasCode calls GetLifeExpectancyData, which calls the service only
 * when age or gender differs from the last fetch or nothing is cached. The cached card text,
 * together with the settings, is kept in XmlState, so a restored task can build its code without a
 * new call. OutputDataInfo names the output table from the same age and gender that SasCode uses.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using SAS.Shared.AddIns;
using System.Drawing.Design;
using System.Xml;
using System.IO;
using System.Text;


namespace EGAddin.LifeExpectancy
{
    public class LifeExpectancy : ISASTaskAddIn, ISASTaskDescription, ISASTask
    {
        /// <summary>
        /// The first letter of the member name goes into the table name (Male gives M), and ReadXML
        /// matches the text "Male", so renaming these members changes both.
        /// </summary>
        public enum LEGender
        {
            Male=0,
            Female=1
        } ;
        

        private ISASTaskConsumer consumer = null;

        private int age = 30;
        private LEGender gender = LEGender.Male;
        /// <summary>
        /// Card text from the last fetch, which may also hold error comment lines. agelasttime and
        /// genderlasttime record the age and gender it was built for.
        /// </summary>
        private string datacards = "";
        private int agelasttime = 0;
        private LEGender genderlasttime = LEGender.Male;
        private bool bShowReport = false;

        public LifeExpectancy()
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
                return "Life Expectancy Table";
            }
        }

        public void Disconnect()
        {
            consumer = null;
        }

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
                return "Uses a web service to retrieve life expectancy data";
            }
        }
        public bool Connect(ISASTaskConsumer Consumer)
        {
            consumer = Consumer;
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
                return "Life Expectancy";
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
                return Assembly.GetExecutingAssembly().Location;
            }
        }

        public string Clsid
        {
            get
            {
                return "ce2eb0e4-d300-4967-87c5-71e5adcc89ed";      // Guid for our task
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
                return false;
            }
        }

        public string IconName
        {
            get
            {
                return "EGAddin.LifeExpectancy.Stop.ico";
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
                return "Uses a web service (at www.xignite.com) to retrieve life expectancy data for the given age and gender.";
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
                return "Life Expectancy";
            }
        }

        public string ProcsUsed
        {
            get
            {
                return "DATA step";
            }
        }
        public string WhatIsDescription
        {
            get
            {
                return "Uses a web service (at www.xignite.com) to retrieve life expectancy data for the given age and gender.";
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
        /// Ignores Index and always reports one ready table. Age 30 and Male give WORK.LEM30, the
        /// same name that SasCode uses in its DATA statement.
        /// </summary>
        public OutputData OutputDataInfo(int Index, out string Source, out string Label)
        {
            Source = string.Format("WORK.LE{0}{1}", gender.ToString()[0], age.ToString());
            Label = string.Format("Life expectancy for {0}, age {1}", gender.ToString(), age);
            return OutputData.Ready;
        }
        /// <summary>
        /// Each read may call the web service through GetLifeExpectancyData. The header includes
        /// today's date, so the text changes from day to day.
        /// </summary>
        public string SasCode
        {
            get
            {
                string data = GetLifeExpectancyData();
                string Name = string.Format("WORK.LE{0}{1}", gender.ToString()[0], age.ToString());
                string header = string.Format("/* Life Expectancy Table for {0} - Age {1} */\n", gender.ToString(), age);
                header += string.Format("/* Retrieved from webservice hosted at www.xignite.com on {0} */\n", DateTime.Now.ToShortDateString());
                string input = string.Format("DATA {0}; \nlength Age 8 Alive 8 Dead 8 DieThatYear 8;\ninput Age Alive Dead DieThatYear; \ncards;\n", Name);
                string report = "";
                // With the report, the "RUN;" line ends the card lines and PROC PRINT prints the
                // new table; the trailing ";" and "RUN;" then close the step. Without the report,
                // the lone ";" ends the cards.
                if (bShowReport)
                    report = "\nRUN; \nPROC PRINT NOOBS LABEL;\n";

                return header + input + data + report + "\n;\nRUN;";
            }
        }
        public bool Initialize()
        {
            return true;
        }
        public ShowResult Show(IWin32Window Owner)
        {
            // show a simple dialog.

            EGAddin.LifeExpectancy.LifeExpectancyForm form = new EGAddin.LifeExpectancy.LifeExpectancyForm();
            // set dialog defaults
            form.Age = age;
            form.Gender = gender;
            form.ShowReport = bShowReport;

            if (DialogResult.OK == form.ShowDialog(Owner))
            {
                // update our settings
                age = form.Age;
                gender = form.Gender;
                bShowReport = form.ShowReport;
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
        /// <summary>
        /// Always returns fixed text, and the setter discards what it is given.
        /// </summary>
        public string Label
        {
            get
            {
                return "Life expectancy";
            }
            set
            {
            }
        }
        public int OutputDataCount
        {
            get
            {
                return 1;        // this task creates a single output data set
            }
        }
        #endregion

        #region Private members
        /// <summary>
        /// Returns cached cards when age and gender both match the last fetch and the cache is not
        /// empty. Otherwise it calls the service and caches whatever it built, error lines
        /// included, so the same age and gender do not trigger another call until one of them
        /// changes.
        /// </summary>
        private string GetLifeExpectancyData()
        {
            // If the age and gender variables are the same as in the last time we displayed the dialog, just return the previous values.
            if ((agelasttime == age) && (genderlasttime == gender) && (datacards.Length > 0))
                return datacards;
            else
            {
                System.Text.StringBuilder sb = new StringBuilder();

                try
                {
                    // instantiate the web service object
                    RemoteLE.XigniteRetirement xignite = new RemoteLE.XigniteRetirement();
                    // get the life expectancy data for specified age and gender
                    RemoteLE.LifeExpectancy le = xignite.GetLifeExpectancy(age, (gender == LEGender.Male) ? RemoteLE.Gender.Male : RemoteLE.Gender.Female);
                    if (le.Outcome == RemoteLE.OutcomeTypes.Success)
                    {
                        // Concatenate it into data card format
                        foreach (RemoteLE.DeathProbability d in le.ProbabilityToDie)
                        {
                            // Probabilities above 1 are clamped to 1, so 1.2 is written as 1.
                            double ddt = (d.DieThatYear > 1d) ? 1d : d.DieThatYear;
                            // One card per age: Age Alive Dead DieThatYear, space separated, in
                            // the order of the INPUT statement, with the point that SAS reads.
                            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} {1} {2} {3} {4}", d.Age, d.Alive, d.Dead, ddt, Environment.NewLine);
                        }
                    }
                    else
                    { // The request failed, so create comment lines stating error reason
                        string reason;

                        // Each failed outcome becomes one SAS comment statement, "* reason;", in
                        // place of the cards.
                        switch (le.Outcome)
                        {
                            case RemoteLE.OutcomeTypes.RegistrationError:
                                reason = "Error: Not registered to use this web service";
                                break;
                            case RemoteLE.OutcomeTypes.RequestError:
                                reason = "Error: Request error occurred at web service";
                                break;
                            case RemoteLE.OutcomeTypes.SystemError:
                                reason = "Error: System error occurred at web service";
                                break;
                            default:
                                reason = "Error: Web service request failed: reason unknown";
                                break;
                        }
                        sb.AppendFormat("* {0};\n", reason);
                    }
                }
                catch (Exception e)
                {
                    // Got some exception while accessing the web service.
                    sb.AppendFormat("* Error: Web service request failed: {0};\n", e.Message);
                    // The full exception text goes into a block comment after the one-line
                    // message.
                    sb.AppendFormat("/* {0} */\n", e.ToString());
                }
                // Save these so that if the user hits 'back' and then 'next', we don't make a second call to the web service
                datacards = sb.ToString();
                agelasttime = age;
                genderlasttime = gender;

                return sb.ToString();
            }

        }
        /// <summary>
        /// Writes age, gender, cacheddata and report in this order, which ReadXML reads back in
        /// sequence. Gender is stored by its member name.
        /// </summary>
        private string WriteXML()
        {
            StringWriter sw = new StringWriter();
            XmlTextWriter xml = new XmlTextWriter(sw);
            xml.WriteStartElement("LifeExpectancy");
            xml.WriteElementString("age", XmlConvert.ToString(age));
            xml.WriteElementString("gender", gender.ToString());
            string sData = datacards.Replace(@"\r\n", "_nl_");
            xml.WriteElementString("cacheddata", sData);
            xml.WriteElementString("report", XmlConvert.ToString(bShowReport));

            xml.WriteEndElement();
            xml.Close();
            return sw.ToString();
        }
        /// <summary>
        /// Null or empty input keeps the current state. A parse failure is swallowed after the
        /// fields read before it have already been replaced.
        /// </summary>
        private void ReadXML(string xml)
        {
            if (xml != null && xml.Length > 0)
            {
                try
                {
                    StringReader sr = new StringReader(xml);
                    XmlTextReader txt = new XmlTextReader(sr);
                    txt.ReadStartElement("LifeExpectancy");
                    age = XmlConvert.ToInt32(txt.ReadElementString("age"));
                    string s = txt.ReadElementString("gender");
                    // Any text other than "Male" is read as Female.
                    gender = ((s == "Male") ? LEGender.Male : LEGender.Female);
                    datacards = txt.ReadElementString("cacheddata");
                    datacards = datacards.Replace("_nl_", @"\r\n");
                    // The restored cards belong to the restored age and gender, so they are reused.
                    agelasttime = age;
                    genderlasttime = gender;
                    bShowReport = XmlConvert.ToBoolean(txt.ReadElementString("report"));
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
