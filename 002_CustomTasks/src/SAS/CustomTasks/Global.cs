using System.Drawing;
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

		/// <summary>
		/// Returns an icon embedded in this assembly as an image of the given size; the name is given
		/// without the assembly's namespace, for example AreaBar.Type_Num.ico.
		/// </summary>
		public static Image GetImageFromResources(string name, Size size)
		{
			using (Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream("SAS.CustomTasks." + name))
			using (Icon icon = new Icon(stream, size))
				return icon.ToBitmap();
		}
	}
}
