/*
 * Maps a ward type, which is a code and text pair, to one row of its table, with the ID property
 * linking the object to that row. Save takes one of three paths: it updates by ID, reuses an
 * existing row with the same code and text, or inserts a new one. Ward calls Save before writing
 * its own row, so the ward type ID is set by then. Load fills the object from a row by ID, and the
 * Test methods supply fixtures that Ward drives along with its own.
 */
using System;
using TorroTec;
using System.Data.SQLite;

namespace CALNEVIO.CLUSTER
{
	public class WardType : CommonDatabaseOperations
	{
		protected override string TableName { get; } = "WardTypes";

		public string WardTypeCode { get; set; } = String.Empty;
		public string WardTypeText { get; set; } = String.Empty;

		public WardType(SQLiteConnection conn)
			: base(conn)
		{

		}

		public override bool Save()
		{
			// An ID of -1 means the object is not stored yet. Any other ID leads to an update of
			// that row.
			if (ID != -1)
			{
				return this.Update();
			}
			else
			{
				// Matching on both code and text makes identical ward types share one row. The
				// first matching row is the one taken.
				using (SQLiteCommand cmd = new SQLiteCommand(String.Format("SELECT [ID] FROM [{0}] WHERE [WardTypeCode] = @code AND [WardTypeText] = @text", TableName), Connection))
				{
					cmd.Parameters.AddWithValue("@code", WardTypeCode);
					cmd.Parameters.AddWithValue("@text", WardTypeText);

					using (SQLiteDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
						{
							ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(reader["ID"], -1));
							// An ID column read back as the -1 fallback counts as failure.
							return (ID != -1);
						}
					}
				}
				return this.Create();
			}
		}

		public override bool Create()
		{
			using (SQLiteCommand cmd = new SQLiteCommand(String.Format("INSERT INTO [{0}] ([WardTypeCode], [WardTypeText]) VALUES (@code, @text)"
				, TableName), Connection))
			{
				cmd.Parameters.AddWithValue("@code", WardTypeCode);
				cmd.Parameters.AddWithValue("@text", WardTypeText);

				// Success needs exactly one inserted row and a last insert ID other than -1.
				// Otherwise ID is left unchanged and false is returned.
				if (cmd.ExecuteNonQuery() == 1)
				{
					int id = Convert.ToInt32(SQLite_Database.GetLastInsertID(Connection, -1));
					if (id != -1)
					{
						ID = id;
						return true;
					}
				}

				return false;
			}
		}

		public override bool Load(int dbID)
		{
			using (SQLiteCommand cmd = new SQLiteCommand(String.Format("SELECT [WardTypeCode], [WardTypeText] FROM [{0}] WHERE [ID] = @dbID", TableName), Connection))
			{
				cmd.Parameters.AddWithValue("@dbID", dbID);
				using (SQLiteDataReader reader = cmd.ExecuteReader())
				{
					if (reader.Read())
					{
						// ID is changed only when a row is found. On a miss the object keeps its
						// previous values.
						ID = dbID;
						WardTypeCode = DatabaseHelper.NullSafeString(reader["WardTypeCode"]);
						WardTypeText = DatabaseHelper.NullSafeString(reader["WardTypeText"]);
						return true;
					}
					else
					{
						return false;
					}
				}
			}
		}


		public override bool Update()
		{
			using (SQLiteCommand cmd = new SQLiteCommand(String.Format("UPDATE [{0}] SET [WardTypeCode] = @code, [WardTypeText] = @text WHERE [ID] = @id",
				TableName), Connection))
			{
				cmd.Parameters.AddWithValue("@code", WardTypeCode);
				cmd.Parameters.AddWithValue("@text", WardTypeText);
				cmd.Parameters.AddWithValue("@id", ID);

				// Returns false when no row has this ID, for example after the row was deleted. It
				// never inserts a replacement.
				return cmd.ExecuteNonQuery() == 1;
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

		public override bool IsEqual(object obj)
		{
			WardType wardType = obj as WardType;
			if (wardType != null)
			{
				// null and String.Empty count as equal, so an object still holding its initial
				// empty strings matches one whose strings are null.
				return (this.ID == wardType.ID &&
					(this.WardTypeCode ?? "") == (wardType.WardTypeCode ?? "") &&
					(this.WardTypeText ?? "") == (wardType.WardTypeText ?? ""));
			}
			else
			{
				return false;
			}
		}

		public override bool TestSetup(string testString, DateTime testTime)
		{
			// The GUID suffix keeps each run's code distinct, so Save inserts a fresh row rather
			// than reusing an old one.
			this.WardTypeCode = testString + Guid.NewGuid().ToString();
			this.WardTypeText = "text" + testString;

			return true;
		}
		public override bool TestModification()
		{
			this.WardTypeCode = "WardTypeCode";
			this.WardTypeText = "WardTypeText";

			return true;
		}
		public override bool TestCleanup()
		{
			// Removes only this row, and returns false if no row with this ID exists.
			return this.Delete();
		}
	}
}
