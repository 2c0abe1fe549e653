using System.Runtime.InteropServices;
using System.Text;

namespace Ini
{
	/// <summary>
	/// Reads and writes values in an .ini file.
	/// </summary>
	public class IniFile
	{
		// Path and file name of the .ini file
		public string path;


		[DllImport("kernel32", EntryPoint="WritePrivateProfileString")]
		private static extern long WritePrivateProfileString(string section, string key, string val, string filePath);
		[DllImport("kernel32", EntryPoint="GetPrivateProfileString")]
		private static extern int GetPrivateProfileString(string section, string key, string def, StringBuilder retVal, int size, string filePath);

		/// <summary>
		/// INIPath = The path (directory + filename) of the INI file to use.
		/// </summary>
		public IniFile(string INIPath)
		{
			path = INIPath;
		}

		/// <summary>
		/// Writes an entry to the .ini file under the given section and key.
		/// </summary>
		public void IniWriteValue(string Section, string Key, string Value)
		{
			// The Windows call creates the file, section and key when they do not exist yet.
			WritePrivateProfileString(Section, Key, Value, path);
		}

		/// <summary>
		/// Retrieves a string from a key within a section and
		/// returns the string, or Default (an empty string unless given) if it is missing.
		/// </summary>
		public string IniReadValue(string Section, string Key, string Default = "")
		{
			// Values longer than the 255-character buffer come back cut short.
			StringBuilder RetVal = new StringBuilder(255);
			GetPrivateProfileString(Section, Key, Default, RetVal, 255, path);
			return RetVal.ToString();
		}
	}
}
