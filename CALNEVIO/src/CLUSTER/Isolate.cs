using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using TorroTec;

namespace CALNEVIO.CLUSTER
{
    /// <summary>
    /// Represents an isolate of a cluster signal: one specimen of a patient, with its organism,
    /// ward and specimen type. This class handles CRUD operations for isolates in the database.
    /// </summary>
    public class Isolate : CommonDatabaseOperations
    {
        /// <summary>
        /// Gets the name of the database table used for isolates.
        /// </summary>
        protected override string TableName { get; } = "Isolates";

        public Patient Patient { get; set; }
        public Organism Organism { get; set; }
        public Ward Ward { get; set; }
        public SpecimenType SpecimenType { get; set; }
        public string SpecimenNumber { get; set; } = string.Empty;
        public DateTime SpecimenDate { get; set; }
        public string IsolateNumber { get; set; } = string.Empty;

        /// <summary>
        /// Initializes a new instance of the <see cref="Isolate"/> class.
        /// </summary>
        /// <param name="conn">The SQLite connection to use.</param>
        public Isolate(SQLiteConnection conn) : base(conn)
        {
            Patient = new Patient(conn);
            Organism = new Organism(conn);
            Ward = new Ward(conn);
            SpecimenType = new SpecimenType(conn);
        }

        /// <summary>
        /// Saves the children, then the isolate; an existing row with the same values is reused.
        /// </summary>
        public override bool Save()
        {
            if (ID != -1)
            {
                return Update();
            }

            bool success = SaveChildren();

            // DateTime.MinValue is stored as NULL, which "=" never matches (as in Patient.Save).
            string dateCondition = SpecimenDate == DateTime.MinValue ? "[SpecimenDate] IS NULL" : "[SpecimenDate] = @specDate";
            using (SQLiteCommand cmd = new SQLiteCommand($"SELECT [ID] FROM [{TableName}] WHERE [PatientID] = @patientID AND [OrganismID] = @orgID AND [WardID] = @wardID " +
                $"AND [SpecimenTypeID] = @specTypeID AND [SpecimenNumber] = @specNum AND {dateCondition} AND [IsolateNumber] = @isolNum", Connection))
            {
                AddParameters(cmd.Parameters);
                using (SQLiteDataReader dr = cmd.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        this.ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(dr["ID"], -1L));
                        return (this.ID != -1) && success;
                    }
                }
            }

            return Create() && success;
        }

        /// <summary>
        /// Creates a new isolate record in the database, after saving its children.
        /// </summary>
        public override bool Create()
        {
            bool success = SaveChildren();

            using (SQLiteCommand query = new SQLiteCommand($"INSERT INTO [{TableName}] ([PatientID], [OrganismID], [WardID], [SpecimenTypeID], [SpecimenNumber], [SpecimenDate], [IsolateNumber]) " +
                "VALUES (@patientID, @orgID, @wardID, @specTypeID, @specNum, @specDate, @isolNum)", Connection))
            {
                AddParameters(query.Parameters);

                if (query.ExecuteNonQuery() == 1)
                {
                    int id = Convert.ToInt32(SQLite_Database.GetLastInsertID(this.Connection, -1));
                    if (id != -1)
                    {
                        this.ID = id;
                        return success;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// Loads an isolate and its children from the database.
        /// </summary>
        public override bool Load(int dbID)
        {
            bool success = false;
            using (SQLiteCommand query = new SQLiteCommand($"SELECT [PatientID], [OrganismID], [WardID], [SpecimenTypeID], [SpecimenNumber], [SpecimenDate], [IsolateNumber] FROM [{TableName}] WHERE [ID] = @dbID", Connection))
            {
                query.Parameters.AddWithValue("@dbID", dbID);
                using (SQLiteDataReader dr = query.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        this.ID = dbID;
                        Patient = new Patient(Connection) { ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(dr["PatientID"], -1L)) };
                        Organism = new Organism(Connection) { ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(dr["OrganismID"], -1L)) };
                        Ward = new Ward(Connection) { ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(dr["WardID"], -1L)) };
                        SpecimenType = new SpecimenType(Connection) { ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(dr["SpecimenTypeID"], -1L)) };
                        SpecimenNumber = DatabaseHelper.NullSafeString(dr["SpecimenNumber"]);
                        SpecimenDate = DatabaseHelper.NullSafeSQLiteDate(dr["SpecimenDate"]);
                        IsolateNumber = DatabaseHelper.NullSafeString(dr["IsolateNumber"]);
                        success = true;
                    }
                }
            }

            if (!success) return false;

            // The children are loaded after the reader is closed.
            success = Patient.Load(Patient.ID) && success;
            success = Organism.Load(Organism.ID) && success;
            success = Ward.Load(Ward.ID) && success;
            success = SpecimenType.Load(SpecimenType.ID) && success;
            return success;
        }

        /// <summary>
        /// Updates an existing isolate record in the database, after saving its children.
        /// </summary>
        public override bool Update()
        {
            bool success = SaveChildren();

            using (SQLiteCommand query = new SQLiteCommand($"UPDATE [{TableName}] SET [PatientID] = @patientID, [OrganismID] = @orgID, [WardID] = @wardID, [SpecimenTypeID] = @specTypeID, " +
                "[SpecimenNumber] = @specNum, [SpecimenDate] = @specDate, [IsolateNumber] = @isolNum WHERE [ID] = @id", Connection))
            {
                AddParameters(query.Parameters);
                query.Parameters.AddWithValue("@id", this.ID);
                return (query.ExecuteNonQuery() == 1) && success;
            }
        }

        /// <summary>
        /// Deletes the current isolate record from the database.
        /// </summary>
        public override bool Delete()
        {
            using (SQLiteCommand query = new SQLiteCommand($"DELETE FROM [{TableName}] WHERE [ID] = @id", Connection))
            {
                query.Parameters.AddWithValue("@id", this.ID);
                return (query.ExecuteNonQuery() == 1);
            }
        }

        /// <summary>
        /// Compares the current object with another object to determine if they are equal.
        /// </summary>
        public override bool IsEqual(object obj)
        {
            if (obj is Isolate cmp)
            {
                return (this.ID == cmp.ID &&
                        this.Patient.IsEqual(cmp.Patient) &&
                        this.Organism.IsEqual(cmp.Organism) &&
                        this.Ward.IsEqual(cmp.Ward) &&
                        this.SpecimenType.IsEqual(cmp.SpecimenType) &&
                        (this.SpecimenNumber ?? "") == (cmp.SpecimenNumber ?? "") &&
                        this.SpecimenDate.RemoveDateTimeStyle() == cmp.SpecimenDate.RemoveDateTimeStyle() &&
                        (this.IsolateNumber ?? "") == (cmp.IsolateNumber ?? ""));
            }
            return false;
        }

        public override bool TestSetup(string testString, DateTime testTime)
        {
            bool success = Patient.TestSetup(testString, testTime);
            success = Organism.TestSetup(testString, testTime) && success;
            success = Ward.TestSetup(testString, testTime) && success;
            success = SpecimenType.TestSetup(testString, testTime) && success;
            SpecimenNumber = testString + Guid.NewGuid();
            SpecimenDate = testTime;
            IsolateNumber = "1";
            return success;
        }

        public override bool TestModification()
        {
            bool success = Patient.TestModification();
            success = Organism.TestModification() && success;
            success = Ward.TestModification() && success;
            success = SpecimenType.TestModification() && success;
            SpecimenNumber = "SpecimenNumber";
            SpecimenDate = DateTime.Now;
            IsolateNumber = "2";
            return success;
        }

        public override bool TestCleanup()
        {
            // The isolate row is removed before the rows it references.
            return this.Delete() & Patient.TestCleanup() & Organism.TestCleanup() & Ward.TestCleanup() & SpecimenType.TestCleanup();
        }

        private bool SaveChildren()
        {
            bool success = Patient.Save();
            success = Organism.Save() && success;
            success = Ward.Save() && success;
            success = SpecimenType.Save() && success;
            return success;
        }

        private void AddParameters(SQLiteParameterCollection parameters)
        {
            parameters.AddWithValue("@patientID", Patient.ID);
            parameters.AddWithValue("@orgID", Organism.ID);
            parameters.AddWithValue("@wardID", Ward.ID);
            parameters.AddWithValue("@specTypeID", SpecimenType.ID);
            parameters.AddWithValue("@specNum", SpecimenNumber);
            parameters.AddWithValue("@specDate", SpecimenDate.ConvertToDatabaseDate());
            parameters.AddWithValue("@isolNum", IsolateNumber);
        }

        /// <summary>
        /// Builds the isolates of one signal from the isolate listing of a CALNEVIO cluster alerts
        /// database: the rows of the listing table (a table other than the cluster details that
        /// holds CLUSTNUM1 and CLUSTNUM) whose cluster numbers match.
        /// </summary>
        /// <param name="inputDatabase">The CALNEVIO database from which to retrieve the isolates.</param>
        /// <param name="outputDatabaseConnection">The connection the new isolates are bound to.</param>
        /// <param name="internalClusterNumber">The CLUSTNUM1 value of the signal.</param>
        /// <param name="signalNumberWithinCluster">The CLUSTNUM value of the signal.</param>
        /// <returns>The isolates of the signal; none are saved yet.</returns>
        public static List<Isolate> GetIsolates(string inputDatabase, SQLiteConnection outputDatabaseConnection, long internalClusterNumber, long signalNumberWithinCluster)
        {
            List<Isolate> isolates = new List<Isolate>();

            using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(inputDatabase, false)))
            {
                connection.Open();

                List<string> tables = new List<string>();
                using (SQLiteCommand command = new SQLiteCommand("SELECT [name] FROM [sqlite_master] WHERE [type] = 'table' AND [name] <> '1 - Cluster details' ORDER BY [name]", connection))
                using (SQLiteDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read()) tables.Add(reader.GetString(0));
                }

                foreach (string table in tables)
                {
                    using (SQLiteCommand command = new SQLiteCommand(string.Format("SELECT * FROM [{0}] WHERE [CLUSTNUM1] = @clustNum1 AND [CLUSTNUM] = @clustNum", table.Replace("]", "]]")), connection))
                    {
                        command.Parameters.AddWithValue("@clustNum1", internalClusterNumber);
                        command.Parameters.AddWithValue("@clustNum", signalNumberWithinCluster);

                        SQLiteDataReader reader;
                        // A table without both cluster number columns is no listing of cluster isolates.
                        try { reader = command.ExecuteReader(); }
                        catch (SQLiteException) { continue; }

                        using (reader)
                        {
                            HashSet<string> columns = new HashSet<string>(Enumerable.Range(0, reader.FieldCount).Select(reader.GetName), StringComparer.OrdinalIgnoreCase);
                            string Text(string column) => columns.Contains(column) ? DatabaseHelper.NullSafeString(reader[column]) : string.Empty;

                            while (reader.Read())
                            {
                                Isolate iso = new Isolate(outputDatabaseConnection);
                                iso.Patient.PatientID = Text(CommonFields.Origin.PatientID);
                                iso.Patient.LastName = Text(CommonFields.Origin.LastName);
                                iso.Patient.FirstName = Text(CommonFields.Origin.FirstName);
                                iso.Patient.Sex = Text(CommonFields.Origin.Sex);
                                iso.Patient.DOB = columns.Contains(CommonFields.Origin.DateOfBirth) ? DatabaseHelper.NullSafeSQLiteDate(reader[CommonFields.Origin.DateOfBirth]) : DateTime.MinValue;
                                iso.Organism.OrgCode = Text(CommonFields.Microbiology.Organism);
                                iso.Ward.WardCode = Text(CommonFields.Location.Ward);
                                iso.Ward.WardType.WardTypeCode = Text(CommonFields.Location.WardType);
                                iso.Ward.Institution.InstitutionCode = Text(CommonFields.Location.Institution);
                                iso.SpecimenType.TextCode = Text(CommonFields.Specimen.SpecimenType);
                                if (int.TryParse(Text(CommonFields.Hidden.SpecimenTypeNumeric), out int numericCode)) iso.SpecimenType.NumericCode = numericCode;
                                iso.SpecimenNumber = Text(CommonFields.Specimen.SpecimenNumber);
                                iso.SpecimenDate = columns.Contains(CommonFields.Specimen.SpecimenDate) ? DatabaseHelper.NullSafeSQLiteDate(reader[CommonFields.Specimen.SpecimenDate]) : DateTime.MinValue;
                                iso.IsolateNumber = Text(CommonFields.Hidden.IsolateNumber);
                                isolates.Add(iso);
                            }
                        }
                    }

                    // The first table that lists the signal's isolates is the listing.
                    if (isolates.Count > 0) break;
                }
            }

            return isolates;
        }
    }
}
