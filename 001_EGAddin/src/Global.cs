using System.IO;
using System.Reflection;

namespace EGAddin
{
	/// <summary>
	/// Values and helpers shared by the tasks of this assembly.
	/// </summary>
	public class Global
	{
		/// <summary>
		/// The task category the tasks of this assembly appear under.
		/// </summary>
		public static string Category
		{
			get
			{
				return "Add-in Examples";
			}
		}

		/// <summary>
		/// Returns the text of a resource embedded in this assembly, named as in the manifest
		/// (for example EGAddin.CharacterizeData.GraphCode.sas).
		/// </summary>
		public static string ReadFileFromAssembly(string name)
		{
			using (Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(name))
			using (StreamReader reader = new StreamReader(stream))
			{
				return reader.ReadToEnd();
			}
		}
	}
}
