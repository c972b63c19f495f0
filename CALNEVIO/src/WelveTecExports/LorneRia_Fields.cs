/*
 * Declares the column maps and header names shared by the line-listing exports.
 * LorneRia_DataFields holds one static ExportDataFieldMap per record column. Each map is built
 * from a CommonFields constant, the column text, a WHO_FieldSize value and, for some columns, a
 * lookup file name and code strings. CommonHeader lists the export names in output order, followed
 * by the per-drug antibiotic columns. WHO_Fungal_Headers and WHO_Individual_Headers derive from it
 * and add the columns their exports append after CommonHeader.
 */
using System.Collections.Generic;
using TorroTec;

namespace CALNEVIO.WelveTecExports
{
    public class LorneRia_DataFields : ExportDataFieldsBase
    {
        public LorneRia_DataFields() : base() { }
        /// <summary>
        /// Only maps that name the lookup file pass non-empty code strings, and SPECIMEN and
        /// PATHOGEN name the file but still pass empty ones.
        /// </summary>
        public static ExportDataFieldMap COUNTRY { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.Country_A, "COUNTRY", ExportDataFieldMap.WHO_FieldSize.Country, "","","","");
        public static ExportDataFieldMap YEAR { get; private set; } = new ExportDataFieldMap(string.Empty, "YEAR", ExportDataFieldMap.WHO_FieldSize.Year, "", "", "", "");
        public static ExportDataFieldMap HCF_ID { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Institution, "HCF_ID", ExportDataFieldMap.WHO_FieldSize.ID_10_12_15_20, "", "", "", "");
        public static ExportDataFieldMap HCF_TYPE { get; private set; } = new ExportDataFieldMap(CommonFields.Location.HealthcareFacilityType, "HCF_TYPE", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "WHO-LineListings.sqlite", "O", "UNK", "");
        public static ExportDataFieldMap HOSPITALUNITTYPE { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Department, "HOSPITALUNITTYPE", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "WHO-LineListings.sqlite", "O", "UNK", "");
        /// <summary>
        /// In each exported row this column's value comes from a PATIENT_ID call given that row's
        /// drug code, not from a reader field.
        /// </summary>
        public static ExportDataFieldMap PATIENT_ID { get; private set; } = new ExportDataFieldMap(string.Empty, "PATIENT_ID", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "", "", "", "");
        public static ExportDataFieldMap AGE { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.Age, "AGE", ExportDataFieldMap.WHO_FieldSize.Age, "", "", "", "");
        public static ExportDataFieldMap GENDER { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.Sex, "GENDER", ExportDataFieldMap.WHO_FieldSize.Sex_1, "WHO-LineListings.sqlite", "O", "UNK", "");
        public static ExportDataFieldMap PATIENTTYPE { get; private set; } = new ExportDataFieldMap(CommonFields.Location.WardType, "PATIENTTYPE", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "WHO-LineListings.sqlite", "O", "UNK", "");
        public static ExportDataFieldMap DATEOFHOSPITALISATION_VISIT { get; private set; } = new ExportDataFieldMap(CommonFields.Location.DateOfAdmission, "DATEOFHOSPITALISATION_VISIT", ExportDataFieldMap.WHO_FieldSize.Date, "", "", "", "");
        public static ExportDataFieldMap PATIENTCOUNTER { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.PatientID, "PATIENTCOUNTER", ExportDataFieldMap.WHO_FieldSize.ID_10_12_15_20, "", "", "", "");
        public static ExportDataFieldMap LABORATORYCODE { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.Laboratory, "LABORATORYCODE", ExportDataFieldMap.WHO_FieldSize.ID_10_12_15_20, "", "", "", "");
        public static ExportDataFieldMap SAMPLE_DATE { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenDate, "SAMPLE_DATE", ExportDataFieldMap.WHO_FieldSize.Date, "", "", "", "");
        public static ExportDataFieldMap ISOLATEID { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenNumber, "ISOLATEID", ExportDataFieldMap.WHO_FieldSize.ID_10_12_15_20, "", "", "", "");
        /// <summary>
        /// SPECIMEN reads the numeric specimen type field; like PATHOGEN, it names the lookup file
        /// but passes empty code strings.
        /// </summary>
        public static ExportDataFieldMap SPECIMEN { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.SpecimenTypeNumeric, "SPECIMEN", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "WHO-LineListings.sqlite", "", "", "");
        public static ExportDataFieldMap PATHOGEN { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Organism, "PATHOGEN", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "WHO-LineListings.sqlite", "", "", "");

        /// <summary>
        /// Static initialisers run in text order, so the maps above are already set when this
        /// dictionary is built from the type.
        /// </summary>
        public static readonly Dictionary<string, List<ExportDataFieldMap>> AllCommonFields = ExportDataFieldsBase.GenerateAllFieldsDictionary(typeof(LorneRia_DataFields));
        /// <summary>
        /// This array must stay below the maps it reads: moved above them, each Export_Name access
        /// would hit a null map and throw during type initialisation. It holds 16 record columns,
        /// with PATIENT_ID sixth, then 13 antibiotic columns, 29 in all, and every row's values
        /// must follow this order.
        /// </summary>
        public static readonly string[] CommonHeader =
        {
            COUNTRY.Export_Name, YEAR.Export_Name, HCF_ID.Export_Name, HCF_TYPE.Export_Name,
            HOSPITALUNITTYPE.Export_Name, PATIENT_ID.Export_Name, AGE.Export_Name, GENDER.Export_Name,
            PATIENTTYPE.Export_Name, DATEOFHOSPITALISATION_VISIT.Export_Name, PATIENTCOUNTER.Export_Name, LABORATORYCODE.Export_Name,
            SAMPLE_DATE.Export_Name, ISOLATEID.Export_Name, SPECIMEN.Export_Name, PATHOGEN.Export_Name,
            AntibioticColumns.ANTIBIOTIC, AntibioticColumns.SIR,
            AntibioticColumns.REFERENCEGUIDELINESSIR,
            AntibioticColumns.DISKLOAD,
            AntibioticColumns.RESULTETESTSIGN,
            AntibioticColumns.RESULTETESTVALUE,
            AntibioticColumns.RESULTETESTSIR,
            AntibioticColumns.RESULTZONEVALUE,
            AntibioticColumns.RESULTZONESIGN,
            AntibioticColumns.RESULTZONESIR,
            AntibioticColumns.RESULTMICSIGN,
            AntibioticColumns.RESULTMICVALUE,
            AntibioticColumns.RESULTMICSIR
        };

        /// <summary>
        /// Holds the plain column-name strings for the per-drug block of CommonHeader. In that
        /// block the zone columns list value before sign, while the Etest and MIC columns list sign
        /// before value, so the drug values in each row must follow the same arrangement.
        /// </summary>
        public class AntibioticColumns
        {
            public static readonly string ANTIBIOTIC = "ANTIBIOTIC";
            public static readonly string SIR = "SIR";
            public static readonly string REFERENCEGUIDELINESSIR = "REFERENCEGUIDELINESSIR";
            public static readonly string DISKLOAD = "DISKLOAD";
            public static readonly string RESULTETESTSIGN = "RESULTETESTSIGN";
            public static readonly string RESULTETESTVALUE = "RESULTETESTVALUE";
            public static readonly string RESULTETESTSIR = "RESULTETESTSIR";
            public static readonly string RESULTZONEVALUE = "RESULTZONEVALUE";
            public static readonly string RESULTZONESIGN = "RESULTZONESIGN";
            public static readonly string RESULTZONESIR = "RESULTZONESIR";
            public static readonly string RESULTMICSIGN = "RESULTMICSIGN";
            public static readonly string RESULTMICVALUE = "RESULTMICVALUE";
            public static readonly string RESULTMICSIR = "RESULTMICSIR";
        }
    }

    /// <summary>
    /// Adds the three fungal columns. AST_METHOD and IDENT_METHOD are read from the reader by
    /// CALNEVIO_Name and converted with MapToExportCode on output, while PERFORMED_TEST takes each
    /// drug result's PERFORMED_TEST value.
    /// </summary>
    public class WHO_Fungal_Headers : LorneRia_DataFields
    {
        public WHO_Fungal_Headers() : base() { }
        public static ExportDataFieldMap AST_METHOD { get; private set; } = new ExportDataFieldMap(CommonFields.Other.WHO_BloodCultureStudy.FungalSusceptibilityTestMethod, "AST_METHOD", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "WHO-LineListings.sqlite", "OT", "", "");
        public static ExportDataFieldMap IDENT_METHOD { get; private set; } = new ExportDataFieldMap(CommonFields.Other.WHO_BloodCultureStudy.FungalIdentificationMethod, "IDENT_METHOD", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "WHO-LineListings.sqlite", "OT", "", "");
        public static ExportDataFieldMap PERFORMED_TEST { get; private set; } = new ExportDataFieldMap(string.Empty, "PERFORMED_TEST", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "", "", "", "");
    }

    /// <summary>
    /// Adds only the AB_CLASS column, which IndividualExportType fills from its static AB_CLASS
    /// property rather than from this map.
    /// </summary>
    public class WHO_Individual_Headers : LorneRia_DataFields
    {
        public WHO_Individual_Headers() : base() { }
        public static ExportDataFieldMap AB_CLASS { get; private set; } = new ExportDataFieldMap(string.Empty, "AB_CLASS", ExportDataFieldMap.WHO_FieldSize.Category_Less_5, "", "", "", "");
    }

}
