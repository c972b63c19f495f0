/*
 * Base for records kept in a database table: subclasses supply the create, load, update, delete
 * and save operations and the test hooks, while this class holds the record ID, which starts at
 * -1, and a connection string or a SQLite connection. Test drives this instance and a second one
 * through a fixed round trip, and ListsAreEqual compares record lists through IsEqual.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SQLite;
using System.Threading;

namespace TorroTec
{
    public abstract class CommonDatabaseOperations
    {
        // Test class for common database properties and operations.
        // Basically 'a test for a test.' Used for debug.

        public int ID { get; set; } = -1;
        protected const int InvalidID = -1;

        protected abstract string TableName { get; }

        /// <summary>
        /// Each constructor sets only one of ConnectionString and Connection; the other stays null.
        /// </summary>
        public CommonDatabaseOperations(string connStr)
        {
            ConnectionString = connStr;
        }

        public CommonDatabaseOperations(SQLiteConnection connection_)
        {
            Connection = connection_;
        }

        public abstract bool Create();
        public abstract bool Load(int dbID);
        public abstract bool Update();
        public abstract bool Delete();
        public abstract bool Save();
        public abstract bool IsEqual(object obj);
        public abstract bool TestSetup(string testString, DateTime testTime);
        public abstract bool TestModification();
        public abstract bool TestCleanup();

        protected string ConnectionString { get; private set; }
        protected SQLiteConnection Connection { get; private set; }

        public static bool ListsAreEqual<T>(List<T> listOne, List<T> listTwo) where T : CommonDatabaseOperations
        {
            if (listOne.Count != listTwo.Count) return false;

            // Matching is by existence, not one-to-one: [A, A, B] and [A, B, B] pass the count
            // check and each item finds an IsEqual partner, so they compare equal.
            return listOne.All(listOneItem => listTwo.Exists(listTwoItem => listTwoItem.IsEqual(listOneItem))) && 
                   listTwo.All(listTwoItem => listOne.Exists(listOneItem => listOneItem.IsEqual(listTwoItem)));
        }

        /// <summary>
        /// Test wrapper for a common set of database tests
        /// </summary>
        public bool Test<T>(T t2, string testString) where T : CommonDatabaseOperations
        {
            // Every step runs even after an earlier failure, since each call sits left of && or is
            // joined by the non-short-circuit &; an exception only makes the result false.
            bool result;
            try { result = TestSetup(testString, DateTime.Now); } catch (Exception) { result = false; }

            try { result = Create() & result; } catch (Exception) { result = false; }

            Thread.Sleep(5000); /* to help satisfy delayed caching operations with Access */

            // Reads the row back into t2 by this instance's ID, which Create must have set.
            try { result = t2.Load(this.ID) && result; } catch (Exception) { result = false; }
            try { result = IsEqual(t2) && result; } catch (Exception) { result = false; }
            try { result = TestModification() && result; } catch (Exception) { result = false; }

            Thread.Sleep(5000); /* to help satisfy delayed caching operations with Access */

            try { result = Update() && result; } catch (Exception) { result = false; }

            Thread.Sleep(5000); /* to help satisfy delayed caching operations with Access */

            try { result = t2.Load(this.ID) && result; } catch (Exception) { result = false; }
            try { result = IsEqual(t2) && result; } catch (Exception) { result = false; }

            try { result = TestCleanup() && result; } catch (Exception) { result = false; }

            return result;
        }
    }
}
