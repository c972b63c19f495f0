// Interim copies, for the dbase branch only, of the few members of TorroTec types that
// dBASE_Library.cs needs and that this branch lacks: DataField, FieldTypes and Criteria (coming as
// VB types in 002_CALNEVIO/TorroTecTypes), DatabaseHelper and CommonFields (TorroTec C# files).
// TorroTec.csproj leaves this file out as soon as TorroTecTypes.vbproj exists; delete it then.
namespace TorroTec
{
    public struct DataField
    {
        public string dbName;
        public int dbLength;
        public string dbType;
        public int dbScale;
    }

    public class FieldTypes
    {
        public static string Boolean_ { get; } = "BOOLEAN";
        public static string Date_ { get; } = "DATE";
        public static string Double_ { get; } = "DOUBLE";
        public static string Integer_ { get; } = "INTEGER";
        public static string Numeric { get; } = "NUMERIC";
        public static string Text { get; } = "TEXT";
    }

    public struct Criteria
    {
        public string FieldName;
        public string TextValues;
    }

    public static class DatabaseHelper
    {
        public static readonly string IsolatesTableName = "Isolates";
        public static readonly string RowIndexColumnName = "ROW_IDX";
    }

    public static class CommonFields
    {
        public static class Microbiology { public const string Organism = "ORGANISM"; }
        public static class Hidden { public const string SpecimenTypeNumeric = "SPEC_CODE"; }
        public static class Location { public const string Department = "DEPARTMENT"; }
    }
}
