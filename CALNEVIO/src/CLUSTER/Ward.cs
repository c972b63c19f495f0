/*
 * Persists a ward row that points at an institution and a ward type, and stores each of those
 * through its own object on the same SQLite connection. Writes go children first: Create, Update
 * and Save save the institution and the ward type before touching the ward row, so the IDs bound
 * into its SQL are current. Load works the other way round. It reads the ward row, then loads each
 * child by the ID it found. The Test methods build, alter and remove a full ward with its children
 * for round-trip checks.
 */
using System;
using TorroTec;
using System.Data.SQLite;

namespace CALNEVIO.CLUSTER
{
	public class Ward : CommonDatabaseOperations
	{
		public Ward(SQLiteConnection conn)
			: base(conn)
		{
			// Both children get this same connection, so every nested Save or Load runs against
			// the same database.
			Institution = new Institution(conn);
			WardType = new WardType(conn);
			WardCode = String.Empty;
			WardText = String.Empty;
			// The overriding property has only a getter, so the constructor is the only place its
			// value can be set.
			TableName = "Wards";
		}

		public Institution Institution { get; set; }
		public WardType WardType { get; set; }
		public string WardCode { get; set; }
		public string WardText { get; set; }

		protected override string TableName
		{
			get;
		}

		public override bool Create()
		{
			bool success = Institution.Save();
			// The child call sits to the left of &&, so the ward type is saved even when the
			// institution save failed. success stays false if either of them failed.
			success = WardType.Save() && success;

			using (SQLiteCommand cmd = new SQLiteCommand(String.Format("INSERT INTO [{0}] ([InstitutionID], [WardTypeID], [WardCode], [WardText]) " +
				"VALUES (@instID, @wardTypeID, @wardCode, @wardText)", TableName), Connection))
			{
				SQLiteParameterCollection parameters = cmd.Parameters;
				parameters.AddWithValue("@instID", Institution.ID);
				parameters.AddWithValue("@wardTypeID", WardType.ID);
				parameters.AddWithValue("@wardCode", WardCode);
				parameters.AddWithValue("@wardText", WardText);

				// Only exactly one affected row counts as an insert. The new row ID is then read
				// back, and -1 is passed as the value that marks a failed lookup.
				if (cmd.ExecuteNonQuery() == 1)
				{
					int id = Convert.ToInt32(SQLite_Database.GetLastInsertID(Connection, -1));
					if (id != -1)
					{
						ID = id;
						// The ward row is stored and ID is set even if a child save failed. In
						// that case the result is still false.
						return success;
					}
				}

				return false;

			}
		}

		public override bool Load(int dbID)
		{
			bool success = false;
			using (SQLiteCommand cmd = new SQLiteCommand(String.Format("SELECT [InstitutionID], [WardTypeID], [WardCode], [WardText] FROM [{0}] WHERE [ID] = @dbID",
				TableName), Connection))
			{

				cmd.Parameters.AddWithValue("@dbID", dbID);
				using (SQLiteDataReader reader = cmd.ExecuteReader())
				{
					// If no row has this ID, the properties keep their earlier values and success
					// stays false.
					if (reader.Read())
					{
						ID = dbID;
						Institution = new Institution(Connection)
						{
							ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(reader["InstitutionID"], -1))
						};
						WardType = new WardType(Connection)
						{
							ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(reader["WardTypeID"], -1))
						};
						WardCode = DatabaseHelper.NullSafeString(reader["WardCode"]);
						WardText = DatabaseHelper.NullSafeString(reader["WardText"]);
						success = true;
					}
				}
			}

			// These loads run whether or not the ward row was found, using whatever child IDs the
			// properties hold. A NULL ID column was read as -1, the fallback given to
			// NullSafeLong.
			success = Institution.Load(Institution.ID) && success;
			success = WardType.Load(WardType.ID) && success;

			return success;
		}

		public override bool Update()
		{
			bool success = Institution.Save();
			success = WardType.Save() && success;

			using (SQLiteCommand cmd = new SQLiteCommand(String.Format("UPDATE [{0}] SET [InstitutionID] = @instID, [WardTypeID] = @typeID, [WardCode] = @code, [WardText] = @text WHERE [ID] = @id",
				TableName), Connection))
			{
				SQLiteParameterCollection parameters = cmd.Parameters;
				parameters.AddWithValue("@instID", Institution.ID);
				parameters.AddWithValue("@typeID", WardType.ID);
				parameters.AddWithValue("@code", WardCode);
				parameters.AddWithValue("@text", WardText);
				parameters.AddWithValue("@id", ID);

				// The UPDATE executes before success is checked. A failed child save never stops
				// the ward row from being written, but it makes the result false.
				return cmd.ExecuteNonQuery() == 1 && success;

			}
		}

		public override bool Delete()
		{
			using (SQLiteCommand cmd = new SQLiteCommand(String.Format("DELETE FROM [{0}] WHERE [ID] = @id",
				TableName), Connection))
			{
				cmd.Parameters.AddWithValue("@id", ID);
				return cmd.ExecuteNonQuery() == 1;
			}
		}

		public override bool Save()
		{
			// An ID of -1 marks an object that is not stored yet. Any other ID is treated as an
			// existing row to update.
			if (ID != -1)
			{
				return this.Update();
			}
			else
			{
				bool success = Institution.Save();
				success = WardType.Save() && success;

				// Looks for a row identical in all four columns, so saving the same ward twice
				// reuses its ID instead of inserting a duplicate. For example, two unsaved wards
				// with the same institution, type, code and text both end up with the first row's
				// ID.
				using (SQLiteCommand cmd = new SQLiteCommand(String.Format("SELECT [ID] FROM [{0}] WHERE [InstitutionID] = @instID AND " +
					"[WardTypeID] = @typeID AND [WardCode] = @code AND [WardText] = @text", TableName), Connection))
				{
					SQLiteParameterCollection parameters = cmd.Parameters;
					parameters.AddWithValue("@instID", Institution.ID);
					parameters.AddWithValue("@typeID", WardType.ID);
					parameters.AddWithValue("@code", WardCode);
					parameters.AddWithValue("@text", WardText);

					using (SQLiteDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
						{
							ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(reader["ID"], -1));
							return (ID != -1 && success);
						}
					}
				}

				// No match was found, so a new row is inserted. Create saves the children again.
				// The ward type now holds an ID, so it takes its Update path.
				return this.Create() && success;
			}
		}

		public override bool IsEqual(object obj)
		{
			Ward ward = obj as Ward;
			if (ward != null)
			{
				// Compares IDs and both children in depth. A null string and String.Empty count as
				// equal here.
				return (this.ID == ward.ID &&
					this.Institution.IsEqual(ward.Institution) &&
					this.WardType.IsEqual(ward.WardType) &&
					(this.WardCode ?? "") == (ward.WardCode ?? "") &&
					(this.WardText ?? "") == (ward.WardText ?? ""));
			}
			else
			{
				return false;
			}
		}

		public override bool TestSetup(string testString, DateTime testTime)
		{
			bool success = Institution.TestSetup(testString, testTime);
			success = WardType.TestSetup(testString, testTime) && success;

			// The GUID suffix makes the code unique for each run, so Save's lookup cannot match a
			// row left by an earlier test.
			this.WardCode = testString + Guid.NewGuid().ToString();
			this.WardText = "text" + testString;

			return success;
		}
		public override bool TestModification()
		{
			bool success = Institution.TestModification();
			success = WardType.TestModification() && success;

			this.WardCode = "WardCode";
			this.WardText = "WardText";

			return success;
		}
		public override bool TestCleanup()
		{
			// Single & evaluates all three calls, so the children are cleaned up even when the
			// ward delete fails. The ward row is removed first, before the rows it references.
			return this.Delete() & Institution.TestCleanup() & WardType.TestCleanup();
		}
	}

}
