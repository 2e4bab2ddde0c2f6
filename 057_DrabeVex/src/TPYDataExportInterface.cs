/*
 * Exposes four operations to COM clients through an IUnknown-based interface, taking file names,
 * base paths, an area list string and a message limit.
 */
using System.Runtime.InteropServices;

namespace DrabeVex
{
	[ComVisible (true), InterfaceType (ComInterfaceType.InterfaceIsIUnknown)]public interface TPYDataExportInterface
	{
		string ExtractDatatypes ();



		void GenerateMessageTask (string tpyFilename, string basePath, int maxMessages);



		void LoadTPYData (string fileName);



		void WriteXmlData (string areaListString, string basePath);
	}
}
