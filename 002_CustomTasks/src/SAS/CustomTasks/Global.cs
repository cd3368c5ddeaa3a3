using System.IO;
using System.Reflection;

namespace SAS.CustomTasks
{
	/// <summary>
	/// Helpers shared by the tasks of this assembly.
	/// </summary>
	public class Global
	{
		/// <summary>
		/// Returns the text of a resource embedded in this assembly under its full manifest name.
		/// </summary>
		public static string ReadFileFromAssembly(string name)
		{
			using (StreamReader reader = new StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(name)))
				return reader.ReadToEnd();
		}
	}
}
