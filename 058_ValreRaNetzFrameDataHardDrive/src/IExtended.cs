/*
 * Declares section-and-element operations on a settings store: listing sections and elements,
 * reading and writing string values, adding, deleting, resetting, saving, and returning a section
 * as a sorted array or Cortex.
 */
using ValreRa.NetzFrame.Data.Memory;
namespace ValreRa.NetzFrame.Data.HardDrive
{
	
	public interface IExtended
	{
		Cortex SectionCortex(string section, Cortex.SortType sortType);
		string[] SectionArray(string section, bool sort);
		void Add(string section, string element, string value);
		string[] SectionList {get;}
		/// <summary>
		/// IndexerName exposes this indexer as ElementList, taking a section name and returning a
		/// string array.
		/// </summary>
		[System.Runtime.CompilerServices.IndexerName("ElementList")]
		string[] this[string section] {get;}
		void Delete(string section);
		void Delete(string section, string element);
		string get_StrFile(string section, string element);
		void set_StrFile(string section, string element, string Value);
		void WriteToDisk();
		void WriteToDisk(string location);
		void Reset();
	}
	
}
