/*
 * Keeps a database connection's settings as values in the "DATABASE" section of the inherited
 * InitZFile and exposes them through two explicit interfaces, with every DBConnectConfig member
 * forwarding to its IDbConnectConfig counterpart through Cc. Setters chain together: storing a
 * product description sets the product type, and storing a product type overwrites the provider
 * type. The password is read and written with an encrypt flag, and mbooPasswordIsDecrypted records
 * whether the stored value was last rewritten by DeCryptPasswordInMemory or by
 * EnCryptPasswordInMemory.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace  ValreRa.NetzFrame.Data.HardDrive
{
	
	[Serializable]
	public class DbConnectInitZFile : InitZFile, IDbConnectConfig, DBConnectConfig
	{
		/// <summary>
		/// False until DeCryptPasswordInMemory runs and false again after EnCryptPasswordInMemory;
		/// DBConnectConfig.Password reads and writes with the negation of this flag as its encrypt
		/// argument.
		/// </summary>
		private bool mbooPasswordIsDecrypted;
		
		public DbConnectInitZFile(string fileOrPathFileName) : base(fileOrPathFileName, false)
		{
		}
		
#region   "Interface IDbConnectConfig"

		void IDbConnectConfig.Open(FileOpenMode aFileOpenMode)
		{
			base.Open(aFileOpenMode);
		}
		
		string IDbConnectConfig.FileOrPathFileName
		{
			get
			{
				return get_FileOrPathFileName(false);
			}
			set
			{
				set_FileOrPathFileName(false, value);
			}
		}
		
		/// <summary>
		/// Checks Server, Database, UserName and Password in that order and returns false at the
		/// first empty one. Operators.CompareString treats null as "", so a null value also counts
		/// as blank.
		/// </summary>
		bool IDbConnectConfig.DataNotBlank()
		{
			if (Operators.CompareString(((IDbConnectConfig)this).Server, "", false) == 0)
			{
				return false;
			}
			else if (Operators.CompareString(((IDbConnectConfig)this).Database, "", false) == 0)
			{
				return false;
			}
			else if (Operators.CompareString(((IDbConnectConfig)this).UserName, "", false) == 0)
			{
				return false;
			}
			else if (Operators.CompareString(((IDbConnectConfig)this)[true], "", false) == 0)
			{
				return false;
			}
			else
			{
				return true;
			}
		}
		
		bool IDbConnectConfig.WriteToDisk(string pathFileName)
		{
			return WriteToDisk(pathFileName);
		}
		
		bool IDbConnectConfig.WriteToDisk()
		{
			// Only null is rejected here; an empty file name reaches the inherited WriteToDisk.
			if (base.get_FileOrPathFileName(false) == null)
				throw new ValreRa.NetzFrame.Exceptions.AppException("FileOrPathFileName is nothing.");
			return WriteToDisk();
		}

		ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType IDbConnectConfig.DatabaseProductType
		{
			get
			{
				string tempValue = get_Value("DATABASE", "DatabaseProductType");
				// The `|` operator evaluates both comparisons. Empty or "None" gives None, and
				// anything else goes through Conversion.Val, so "12abc" gives 12 and "abc" gives
				// 0.
				if (Operators.CompareString(tempValue, "", false) == 0 | Operators.CompareString(tempValue, "None", false) == 0)
				{
                    return ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.None;
				}
				else
				{
                    // Math.Round uses banker's rounding, so "2.5" gives 2 and "3.6" gives 4. The
                    // checked cast throws OverflowException outside the int range, and the
                    // resulting number is not checked against the enum's defined members.
                    return (ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType)checked((int)Math.Round(Conversion.Val(tempValue)));
				}
			}
			set
			{
				set_Value("DATABASE", "DatabaseProductType", ((int)value).ToString());
				// Runs after the number is stored because the mapping re-reads the product type
				// through the getter; every product type set therefore overwrites
				// DataProviderType.
				MatchDbProductWithDpsType();
			}
		}

		ValreRa.NetzFrame.Data.@base.Objects.DataProviderType IDbConnectConfig.DataProviderType
		{
			get
			{
				string tempValue = get_Value("DATABASE", "DataProviderType");
				if (Operators.CompareString(tempValue, "", false) == 0 | Operators.CompareString(tempValue, "None", false) == 0)
				{
                    return ValreRa.NetzFrame.Data.@base.Objects.DataProviderType.None;
				}
				else
				{
                    return (ValreRa.NetzFrame.Data.@base.Objects.DataProviderType)checked((int)Math.Round(Conversion.Val(tempValue)));
				}
			}
			set
			{
				// Only stores the number, so a provider chosen here lasts until the product type
				// is next set.
				set_Value("DATABASE", "DataProviderType", ((int)value).ToString());
			}
		}

        string IDbConnectConfig.DatabaseProductDescription
        {
            get
            {
                return get_Value("DATABASE", "DatabaseProduct_Description");
            }
            set
            {
                set_Value("DATABASE", "DatabaseProduct_Description", value);
                // The description is stored before the mapping, so a description that matches
                // nothing throws but stays in the file.
                MatchDbDescriptionWithDpType();
            }
        }

        /// <summary>
        /// Comparisons are exact and case-sensitive (binary compare); "microsoft sql server" or a
        /// null description matches none of the six texts and throws. Each match goes through the
        /// DatabaseProductType setter, so it also sets the provider type.
        /// </summary>
        private void MatchDbDescriptionWithDpType()
        {
            string tempValue = ((IDbConnectConfig)this).DatabaseProductDescription;

            if (Operators.CompareString(tempValue, "Microsoft SQL Server", false) == 0) {
                ((IDbConnectConfig)this).DatabaseProductType = ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.MicrosoftSqlServer;
            }
            else if (Operators.CompareString(tempValue, "Oracle Database", false) == 0) {
                ((IDbConnectConfig)this).DatabaseProductType = ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.Oracle;
            }
            else if (Operators.CompareString(tempValue, "IBM DB2", false) == 0) {
                ((IDbConnectConfig)this).DatabaseProductType = ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.Db2;
            }
            else if (Operators.CompareString(tempValue, "Microsoft FoxPro", false) == 0) {
                ((IDbConnectConfig)this).DatabaseProductType = ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.FoxPro;
            }
            else if (Operators.CompareString(tempValue, "MySQL Server", false) == 0) {
                ((IDbConnectConfig)this).DatabaseProductType = ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.Mysql;
            }
            else if (Operators.CompareString(tempValue, "Microsoft Access", false) == 0) {
                ((IDbConnectConfig)this).DatabaseProductType = ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.Access;
            }
            else {
                throw new ValreRa.NetzFrame.Exceptions.AppException("Select Case DBDescription error.");
            }
        }

        /// <summary>
        /// Example: Access and FoxPro both map to Odbc, while MicrosoftSqlServer maps to OleDb. A
        /// stored number such as "99" comes back from the getter as an undefined enum value and
        /// reaches the default branch.
        /// </summary>
        private void MatchDbProductWithDpsType()
        {

            switch (((IDbConnectConfig)this).DatabaseProductType)
            {
                case ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.MicrosoftSqlServer:
                    ((IDbConnectConfig)this).DataProviderType = ValreRa.NetzFrame.Data.@base.Objects.DataProviderType.OleDb;
                    break;
				
                case ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.Mysql:
                    ((IDbConnectConfig)this).DataProviderType = ValreRa.NetzFrame.Data.@base.Objects.DataProviderType.MySql;
                    break;
				
                case ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.Oracle:
                    ((IDbConnectConfig)this).DataProviderType = ValreRa.NetzFrame.Data.@base.Objects.DataProviderType.OracleClient;
                    break;
				
                case ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.Access:
                    ((IDbConnectConfig)this).DataProviderType = ValreRa.NetzFrame.Data.@base.Objects.DataProviderType.Odbc;
                    break;
				
                case ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.FoxPro:
                    ((IDbConnectConfig)this).DataProviderType = ValreRa.NetzFrame.Data.@base.Objects.DataProviderType.Odbc;
                    break;
				
                case ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.Db2:
                    ((IDbConnectConfig)this).DataProviderType = ValreRa.NetzFrame.Data.@base.Objects.DataProviderType.Db2Client;
                    break;
				
                case ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType.None:
                    ((IDbConnectConfig)this).DataProviderType = ValreRa.NetzFrame.Data.@base.Objects.DataProviderType.None;
                    break;
				
                default:
                    throw new ValreRa.NetzFrame.Exceptions.AppException("Select Case DatabaseProduct_Type error.");
            }
        }
		
		
		string IDbConnectConfig.Server
		{
			get
			{
				return get_Value("DATABASE", "Server");
			}
			set
			{
				set_Value("DATABASE", "Server", value);
			}
		}
		
		string IDbConnectConfig.Database
		{
			get
			{
				return get_Value("DATABASE", "Database");
			}
			set
			{
				set_Value("DATABASE", "Database", value);
			}
		}
		
		string IDbConnectConfig.UserName
		{
			get
			{
				return get_Value("DATABASE", "UserName");
			}
			set
			{
				set_Value("DATABASE", "UserName", value);
			}
		}
		
		string IDbConnectConfig.this[bool encrypt = true]
		{
			get
			{
				// The encrypt flag is passed unchanged to the base accessor; the default is true.
				return get_Value("DATABASE", "Password", encrypt);
			}
			set
			{
				set_Value("DATABASE", "Password", encrypt, value);
			}
		}
		
		bool IDbConnectConfig.Enabled
		{
			get
			{
				// Only the exact text "1" counts as enabled, so "", "true" or "0" all give false.
				return Operators.CompareString(get_Value("DATABASE", "Enabled"), "1", false) == 0;
			}
			set
			{
				if (value)
					set_Value("DATABASE", "Enabled", "1");
				else
					set_Value("DATABASE", "Enabled", "0");
			}
		}
		
		void IDbConnectConfig.DeCryptPasswordInMemory()
		{
			if (!mbooPasswordIsDecrypted)
			{
				// Reads the password with encrypt true and stores the result through the overload
				// without the flag; the flag makes repeated calls do nothing until
				// EnCryptPasswordInMemory runs.
				set_Value("DATABASE", "Password", get_Value("DATABASE", "Password", true));
				mbooPasswordIsDecrypted = true;
			}
		}
		
		void IDbConnectConfig.EnCryptPasswordInMemory()
		{
			if (mbooPasswordIsDecrypted)
			{
				// The reverse step: reads without the flag and stores with encrypt true, then
				// clears the flag.
				set_Value("DATABASE", "Password", true, get_Value("DATABASE", "Password"));
				mbooPasswordIsDecrypted = false;
			}
		}
		
#endregion

#region   "Interface DBConnectConfig"

		// The VB contract of the same settings, which the VB desks, connections and server use.
		// Its Password is the plain text, stored in the form that the in-memory flag says (see DeCryptPasswordInMemory).
		private IDbConnectConfig Cc => this;
		/// <summary>
		/// Because every member forwards through Cc, the setter cascades, the null check in
		/// WriteToDisk and the description exception all apply to this contract as well.
		/// </summary>
		void DBConnectConfig.Open(FileOpenMode aFileOpenMode) => Cc.Open(aFileOpenMode);
		string DBConnectConfig.FileOrPathFileName { get => Cc.FileOrPathFileName; set => Cc.FileOrPathFileName = value; }
		string DBConnectConfig.Server { get => Cc.Server; set => Cc.Server = value; }
		string DBConnectConfig.Database { get => Cc.Database; set => Cc.Database = value; }
		string DBConnectConfig.UserName { get => Cc.UserName; set => Cc.UserName = value; }
		/// <summary>
		/// Before DeCryptPasswordInMemory the flag is false, so this uses Cc[true]; after it, it
		/// uses Cc[false].
		/// </summary>
		string DBConnectConfig.Password { get => Cc[!mbooPasswordIsDecrypted]; set => Cc[!mbooPasswordIsDecrypted] = value; }
		bool DBConnectConfig.Enabled { get => Cc.Enabled; set => Cc.Enabled = value; }
		ValreRa.NetzFrame.Data.@base.Objects.DatabaseProductType DBConnectConfig.DatabaseProduct_Type { get => Cc.DatabaseProductType; set => Cc.DatabaseProductType = value; }
		ValreRa.NetzFrame.Data.@base.Objects.DataProviderType DBConnectConfig.DataProvider_Type { get => Cc.DataProviderType; set => Cc.DataProviderType = value; }
		string DBConnectConfig.DatabaseProduct_Description { get => Cc.DatabaseProductDescription; set => Cc.DatabaseProductDescription = value; }
		void DBConnectConfig.DeCryptPasswordInMemory() => Cc.DeCryptPasswordInMemory();
		void DBConnectConfig.EnCryptPasswordInMemory() => Cc.EnCryptPasswordInMemory();
		bool DBConnectConfig.WriteToDisk() => Cc.WriteToDisk();
		bool DBConnectConfig.WriteToDisk(string pathFileName) => Cc.WriteToDisk(pathFileName);
		bool DBConnectConfig.DataNotBlank() => Cc.DataNotBlank();

#endregion
		
	}
	
}
