using System;          
using System.IO;
using System.Text;
using System.Data.SqlClient;  


namespace GroupPopulator
{
	class GroupPopulator
	{

  // Change the constant to your Sql Server 
  // and connection information.

  private static string myMMSConnectionString = "Initial Catalog=MicrosoftIdentityIntegrationServer;Data Source=localhost;Integrated Security=SSPI;";
  private static string myGroupConnectionString = "Initial Catalog=MIIS_Group_Populator;Data Source=localhost;Integrated Security=SSPI;";
		private static string GroupTable = "GroupDefinitions";
		private static StreamWriter outputFile = null;
		private static System.Collections.Hashtable memberHash = null;
		private static System.Collections.ArrayList memberList = null;

		[STAThread]
		static int Main(string[] args)
		{
			if (args.Length > 0)
			{
				Console.WriteLine();
				Console.WriteLine("Usage: GroupPopulator.exe");
				Console.WriteLine();

				return -2;
			}

			try
			{
				PopulateGroups();
			}
		
			catch (Exception e)
			{
				// Display the error.
				Console.WriteLine();
				Console.WriteLine("Error: Exception occured");
				Console.WriteLine("Message: " + e.Message);
				Console.WriteLine("StackTrace: " + e.StackTrace);
				Console.WriteLine();

				return -1;
			}

			return 0;
		}
  

		// This function reads the group definitions and writes each group
		// and its members to the output file.
		static void PopulateGroups()
		{
			SqlConnection myGroupConnection = null;
			SqlConnection myMMSConnection = null;
			SqlDataReader myReader = null;

			// Create filestream and input an outputfile
			FileStream fs = null;

			try
			{
				fs = new FileStream("output.txt", System.IO.FileMode.Create);
				outputFile = new StreamWriter(fs, System.Text.Encoding.Unicode);

				// This string contains the connection string for a connection
				// to the MIIS_Group_Populator sample.

				myGroupConnection = new SqlConnection(myGroupConnectionString);
				myGroupConnection.Open();

				// This string contains the connection string for a connection
				// to the mms (metaverse) sample.
				myMMSConnection = new SqlConnection(myMMSConnectionString);
				myMMSConnection.Open();

				// This SQL string will return the group definitions.
				string mySelectQuery = "select groupuid, displayname, clause from " + GroupTable + " with (nolock)";
 
				SqlCommand myCommand = new SqlCommand(mySelectQuery, myGroupConnection);

				// Create database variables and initialize them.
				string guid   = "";
				string dn     = "";
				string filter = "";

				memberList = new System.Collections.ArrayList();
				memberHash = new System.Collections.Hashtable(); 

				object[] itemArray = new object[3];

				// Get the records
				myReader = myCommand.ExecuteReader();

				// While there are still records to return, fetch them and write them
				while (myReader.Read())
				{
					myReader.GetValues(itemArray);
					
					if (!itemArray[0].ToString().Equals("") && 
						!itemArray[1].ToString().Equals("") && 
						!itemArray[2].ToString().Equals(""))
					{
						guid   =  itemArray[0].ToString().Trim();
						dn     =  itemArray[1].ToString().Trim();
						filter =  itemArray[2].ToString().Trim();

						GetMembers(filter);

						outputFile.WriteLine("displayname: " + dn.Trim());
						outputFile.WriteLine("objecttype: group");
						outputFile.WriteLine("uid: " + guid.Trim());

						foreach (string item in memberList)
						{
							outputFile.WriteLine("member: {" + item + "}");
						}
						outputFile.WriteLine();
					}
				}
			}
        
			finally
			{
				// Close the connection and the StreamWriter.
				if (outputFile != null)
				{
					outputFile.Close();
				}
				if (myReader != null)
				{
					myReader.Close();
				}
				if (myMMSConnection != null)
				{
					myMMSConnection.Close();
				}
				if (myGroupConnection != null)
				{
					myGroupConnection.Close();
				}
			}
			return;
		}

		private static void GetMembers(string whereclause)
		{
			SqlConnection myMMSConnection = null;
			SqlDataReader myReader = null;

			try
			{
				// This string contains the connection string for a connection
				// to the mms (metaverse) sample.

				myMMSConnection = new SqlConnection(myMMSConnectionString);
				myMMSConnection.Open();

				// This SQL string will return the details.
				string mySelectQuery = "select object_id, displayname from mms_metaverse with (nolock) where " + whereclause;
 
				SqlCommand myCommand = new SqlCommand(mySelectQuery, myMMSConnection);

				// Create database variables and initialize them.
				string guid = "";
				string dn = "";
				memberList.Clear();

				object[] itemArray = new object[2];

				// Get the records
				myReader = myCommand.ExecuteReader();
      
				// While there are still records to return, fetch them and write them

				while (myReader.Read())
				{
					myReader.GetValues(itemArray);

					if (!itemArray[0].ToString().Equals("") && !itemArray[1].ToString().Equals(""))
					{
						guid =  itemArray[0].ToString().ToUpper().Trim();
						dn =  itemArray[1].ToString().Trim();
						memberList.Add(guid);

						// Writes member only once to output file
						if (!memberHash.ContainsKey(guid)) 
						{
							memberHash.Add(guid, null);
							outputFile.WriteLine("displayname: " + dn);
							outputFile.WriteLine("objecttype: person");
							outputFile.WriteLine("uid: {" + guid + "}");
							outputFile.WriteLine("");
						} 
					}	
				}

			}
			finally
			{
				// Close the reader and the connection.
				if (myReader != null)
				{
					myReader.Close();
				}
				if (myMMSConnection != null)
				{
					myMMSConnection.Close();
				}
			}
			return;
		}
  }
}
