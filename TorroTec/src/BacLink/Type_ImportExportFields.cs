using System;

namespace TorroTec
{
    /// <summary>One BacLink field: where it is read in the input file and what it becomes in the output.</summary>
    public struct Type_ImportExportFields
    {
        public Type_ImportNormalFields ImportField;
        public DataField ExportField;
    }

    /// <summary>Where a field is found in the input file (by name, number or fixed column).</summary>
    public struct Type_ImportNormalFields
    {
        public string LocalFieldName;
        /// <summary>A value used for every record when the field is not read from the file</summary>
        public string LocalFixedValue;
        public int LocalFieldNumber;
        public string LocalFieldTwoName;
        public int LocalFieldTwoNumber;
        public string LocalFieldThreeName;
        public int LocalFieldThreeNumber;
        public int LocalStartPosition;
        public int LocalFieldLength;
        public string CurrentLocalValue;
        public string CurrentCalnevioText;
        public DateTime CurrentCalnevioDate;
        public bool CurrentCalnevioBoolean;
        public string CalnevioDescription;
        /// <summary>The date format of a date field</summary>
        public Type_ImportDate DateField;
        public bool IncludeInDisplay;
        public bool IncludeInExport;
    }
}
