/*
 * Declares the connection settings contract: file access, server, database, user, an
 * encrypt-flagged password, enabled flag, product, provider and description, password conversion
 * in memory, saving and a completeness check.
 */
namespace ValreRa.NetzFrame.Data.HardDrive
{
	
	public interface IDbConnectConfig
	{
		void Open(FileOpenMode aFileOpenMode);
		string FileOrPathFileName {get; set;}
		string Server {get; set;}
		string Database {get; set;}
		string UserName {get; set;}
		/// <summary>
		/// IndexerName gives the indexer the name Password, so languages without C# indexers see a
		/// parameterized Password property.
		/// </summary>
		[System.Runtime.CompilerServices.IndexerName("Password")]
		string this[bool encrypt = true] {get; set;}
		bool Enabled {get; set;}
		ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType DatabaseProductType {get; set;}
        ValreRa.NetzFrame.Data.@base.Objects.DataProviderType DataProviderType {get; set;}
        string DatabaseProductDescription { get; set; }
		void DeCryptPasswordInMemory();
		void EnCryptPasswordInMemory();
		bool WriteToDisk();
		bool WriteToDisk(string pathFileName);
		bool DataNotBlank();
	}
	
}
