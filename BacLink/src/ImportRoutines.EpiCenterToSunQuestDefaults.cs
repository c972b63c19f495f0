/*
 * Configures the shared import layout for several laboratory export formats, one public static
 * method per format. Each method writes the source column names into the ImportField of entries in
 * the global BacLinkFields array, using the indexes held in FieldNumber. It then sets up the
 * global ImportFileDrugs array, which describes how antimicrobial name, result and qualitative
 * result columns are read, with layouts stored from index 1 upward. All methods except Copernico
 * also grow BacLinkFields past its current upper bound and register format-specific extra fields
 * through DefineBacLinkField. Because these methods change global arrays in place, each call
 * builds on whatever earlier calls left there.
 */
using Microsoft.VisualBasic;
using System;
using static BacLink.modDatabaseRoutines;
using static BacLink.Globals;
using System.Windows.Forms;
using System.Data.SQLite;
using TorroTec;
using static TorroTec.NumericExtensions;
using static TorroTec.CommonFields.Microbiology;
using static TorroTec.CommonFields.Origin;

namespace BacLink
{
	static partial class ImportRoutines
	{
		partial class FileFormatDefaultConfigurations
		{
			/// <summary>
			/// Maps a named-column export in which both antimicrobial layouts read the drug name
			/// from the same column. Layout 1 reads a disk diameter and layout 2 reads an MIC. Five
			/// extra fields are then appended after the existing BacLinkFields entries.
			/// </summary>
			public static void BDEpiCenterExport()
			{
				int I;
				int n_OldFields;
				DictionaryInfo DefInfo = default(DictionaryInfo);
				DictionaryInfo AttInfo = default(DictionaryInfo);
				// Upper bound 2 gives slots 0 to 2, and only slots 1 and 2 are filled. Assigning a
				// new array drops any layouts left by an earlier configuration.
				ImportFileDrugs = new Type_ImportAntibioticFields[2 + 1];
				// inst supplies the index of each standard field inside BacLinkFields, so every
				// assignment below targets a fixed slot.
				Type_StandardFields inst = FieldNumber;

				// The export gives the patient name as one column, so the separate last-name and
				// first-name columns are set to empty strings and only FullName gets a source
				// column.
				BacLinkFields[inst.LastName].ImportField.LocalFieldName = "";
				BacLinkFields[inst.FirstName].ImportField.LocalFieldName = "";
				BacLinkFields[inst.FullName].ImportField.LocalFieldName = "Patient Name";
				BacLinkFields[inst.PatientNumber].ImportField.LocalFieldName = "Patient ID";
				BacLinkFields[inst.SpecimenNumber].ImportField.LocalFieldName = "Accession #";
				BacLinkFields[inst.Sex].ImportField.LocalFieldName = "Patient Sex";
				BacLinkFields[inst.DateOfBirth].ImportField.LocalFieldName = "Patient Birth Date";
				BacLinkFields[inst.Age].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Institution].ImportField.LocalFieldName = "Specimen Client ID";
				BacLinkFields[inst.Location].ImportField.LocalFieldName = "Specimen Hospital Service";
				BacLinkFields[inst.LocationType].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Department].ImportField.LocalFieldName = "";
				BacLinkFields[inst.DateAdmission].ImportField.LocalFieldName = "Admission Date/Time";
				BacLinkFields[inst.SpecimenDate].ImportField.LocalFieldName = "Specimen Collection Date/Time";
				BacLinkFields[inst.SpecimenType].ImportField.LocalFieldName = "Specimen Type";
				BacLinkFields[inst.Organism].ImportField.LocalFieldName = "Isolate Organism Name";
				BacLinkFields[inst.IsolateNumber].ImportField.LocalFieldName = "Isolate #";
				BacLinkFields[inst.Serotype].ImportField.LocalFieldName = "";
				BacLinkFields[inst.BetaLactamase].ImportField.LocalFieldName = "";
				BacLinkFields[inst.ESBL].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Comment].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Origin].ImportField.LocalFieldName = "";
				BacLinkFields[inst.TestMethod].ImportField.LocalFieldName = "";

				// Widens the export length of institution and location to 30 to hold the longer
				// client and hospital-service values of this format.
				BacLinkFields[inst.Institution].ExportField.dbLength = 30;
				BacLinkFields[inst.Location].ExportField.dbLength = 30;

				// Walks indexes 1 through the upper bound, which is 2 here, and skips slot 0. The
				// if guard in front of the do-while means the body never runs when the upper bound
				// is below 1.
				int arg1 = ((Array)ImportFileDrugs).GetUpperBound(0);
				int I_ = 1;
				if (I_ <= arg1)
				{
					do
					{
						I = I_;
						// The entry is copied into a local, changed, then stored back at the same
						// index, so the array holds the new values whether the element type is a
						// value type or a reference type.
						Type_ImportAntibioticFields argTabImportField = ImportFileDrugs[I];
						argTabImportField.DrugNameField = "Isolate Antimicrobial Name";
						// The index selects the layout. Index 1 reads the diameter column with
						// disk-diffusion interpretation, and index 2 reads the MIC column with
						// broth interpretation. Neither layout has a qualitative result column.
						switch (I)
						{
							case 1:
								argTabImportField.DrugCalnevioCode = "0";
								argTabImportField.DrugTestMethod = DefaultPipInterpretation.DiskDiffusion;
								argTabImportField.DrugQualResultField = "";
								argTabImportField.DrugResultField = "Isolate Antimicrobial Diameter";
								break;
							case 2:
								argTabImportField.DrugCalnevioCode = "1";
								argTabImportField.DrugTestMethod = DefaultPipInterpretation.Broth;
								argTabImportField.DrugQualResultField = "";
								argTabImportField.DrugResultField = "Isolate Antimicrobial MIC";
								break;
						}
						ImportFileDrugs[I] = argTabImportField;

						I_++;
					}
					while (I_ <= arg1);
				}

				// Grows BacLinkFields by cntAdd slots. For example, with an upper bound of 40 the
				// new length is 46, and slots 41 through 45 become available for the fields
				// defined below.
				int cntAdd = 5;
				n_OldFields = ((Array)BacLinkFields).GetUpperBound(0);
				Array.Resize(ref BacLinkFields, (n_OldFields + cntAdd) + 1);

				// The pre-increment makes the first new index the old upper bound plus one, and
				// arg3 to arg6 follow it in order. Each one must stay inside the range just added
				// by the resize.
				int arg2 = ++n_OldFields;
				int arg3 = n_OldFields + 1;
				int arg4 = n_OldFields + 2;
				int arg5 = n_OldFields + 3;
				int arg6 = n_OldFields + 4;

				// Argument order for DefineBacLinkField: source column name, long label, database
				// field name, export type, export length and export format. The empty
				// argExportFormat and argFieldType declared here are reused by the later
				// text-field calls.
				string argLocalFieldName = "Ordering Physician Name";
				string argLongLabel = "Ordering physician";
				string argDatabaseFieldName = "ORDER_MD";
				string argExportType = "TEXT";
				int argExportLength = 30;
				string argExportFormat = "";
				bool argStandard = true;
				bool argUserVisible = true;
				string argFieldType = "";
				// DefInfo and AttInfo are passed by ref and are the same locals in all five calls,
				// so any change one call makes to them is seen by the next.
				DefineBacLinkField(arg2, ref Globals.BacLinkFields, argLocalFieldName, argLongLabel, argDatabaseFieldName, argExportType, argExportLength, argExportFormat, ref DefInfo, ref AttInfo, argStandard, argUserVisible, argFieldType, "");

				string argLocalFieldName1 = "Specimen Body Site";
				string argLongLabel1 = "Specimen site";
				string argDatabaseFieldName1 = "SPEC_SITE";
				string argExportType1 = "TEXT";
				int argExportLength1 = 10;
				bool argStandard1 = true;
				bool argUserVisible1 = true;
				DefineBacLinkField(arg3, ref Globals.BacLinkFields, argLocalFieldName1, argLongLabel1, argDatabaseFieldName1, argExportType1, argExportLength1, argExportFormat, ref DefInfo, ref AttInfo, argStandard1, argUserVisible1, argFieldType, "");

				// The only date field in this group, exported with length 8 in M/D/Y format. It
				// uses its own format variable so the empty text format stays unchanged for the
				// calls that follow.
				string argLocalFieldName2 = "Specimen Finalized Date/Time";
				string argLongLabel2 = "Date finalized";
				string argDatabaseFieldName2 = "DATE_FINAL";
				string argExportType2 = "DATE";
				int argExportLength2 = 8;
				string argExportFormat1 = "M/D/Y";
				bool argStandard2 = true;
				bool argUserVisible2 = true;
				DefineBacLinkField(arg4, ref Globals.BacLinkFields, argLocalFieldName2, argLongLabel2, argDatabaseFieldName2, argExportType2, argExportLength2, argExportFormat1, ref DefInfo, ref AttInfo, argStandard2, argUserVisible2, argFieldType, "");

				// The source column name must match the export header exactly, including its
				// abbreviated spelling.
				string argLocalFieldName3 = "Exclude Frm Stats";
				string argLongLabel3 = "Exclude";
				string argDatabaseFieldName3 = "EXCLUDE";
				string argExportType3 = "TEXT";
				int argExportLength3 = 10;
				bool argStandard3 = true;
				bool argUserVisible3 = true;
				DefineBacLinkField(arg5, ref Globals.BacLinkFields, argLocalFieldName3, argLongLabel3, argDatabaseFieldName3, argExportType3, argExportLength3, argExportFormat, ref DefInfo, ref AttInfo, argStandard3, argUserVisible3, argFieldType, "");

				string argLocalFieldName4 = "Isolate Preliminary/Final Status";
				string argLongLabel4 = "Report status";
				string argDatabaseFieldName4 = "REPRT_STAT";
				string argExportType4 = "TEXT";
				int argExportLength4 = 10;
				bool argStandard4 = true;
				bool argUserVisible4 = true;
				DefineBacLinkField(arg6, ref Globals.BacLinkFields, argLocalFieldName4, argLongLabel4, argDatabaseFieldName4, argExportType4, argExportLength4, argExportFormat, ref DefInfo, ref AttInfo, argStandard4, argUserVisible4, argFieldType, "");
			}

			/// <summary>
			/// Maps a headerless positional export whose columns are named "FIELD n". Organism and
			/// OrganismOriginal both read column 10. Column 40 feeds both the specimen date and a
			/// new antimicrobial test-date field. Sixty drug layouts of three consecutive columns
			/// are then built.
			/// </summary>
			public static void SensititreExport()
			{
				// For a zero-based array, Length minus 1 is the upper bound, the same value the
				// other methods obtain from GetUpperBound(0).
				int n_OldFields = BacLinkFields.Length - 1;

				DictionaryInfo DefInfo = default(DictionaryInfo);
				DictionaryInfo AttInfo = default(DictionaryInfo);

				Type_StandardFields inst = FieldNumber;
				// Patient number gets a length of 20 on both the import side and the export side,
				// so values read in full are not cut on export.
				BacLinkFields[inst.PatientNumber].ImportField.LocalFieldName = "FIELD 3";
				BacLinkFields[inst.PatientNumber].ImportField.LocalFieldLength = 20;
				BacLinkFields[inst.PatientNumber].ExportField.dbLength = 20;

				BacLinkFields[inst.FirstName].ImportField.LocalFieldName = "FIELD 5";
				BacLinkFields[inst.LastName].ImportField.LocalFieldName = "FIELD 4";
				BacLinkFields[inst.DateOfBirth].ImportField.LocalFieldName = "FIELD 13";
				BacLinkFields[inst.Age].ImportField.LocalFieldName = "FIELD 14";
				BacLinkFields[inst.Sex].ImportField.LocalFieldName = "FIELD 15";

				BacLinkFields[inst.SpecimenNumber].ImportField.LocalFieldName = "FIELD 7";
				BacLinkFields[inst.IsolateNumber].ImportField.LocalFieldName = "FIELD 8";
				BacLinkFields[inst.SpecimenDate].ImportField.LocalFieldName = "FIELD 40";
				BacLinkFields[inst.SpecimenType].ImportField.LocalFieldName = "FIELD 11";
				BacLinkFields[inst.Organism].ImportField.LocalFieldName = "FIELD 10";
				BacLinkFields[inst.OrganismOriginal].ImportField.LocalFieldName = "FIELD 10";

				// Adds exactly one slot, and the pre-increment below makes arg the index of that
				// new slot.
				Array.Resize(ref BacLinkFields, (n_OldFields + 1) + 1);
				int arg = ++n_OldFields;

				string argLongLabel = "Antimicrobials - Test date";
				// The database field name comes from the AST_Date constant brought in by the
				// static imports rather than from a literal.
				string argDatabaseFieldName = AST_Date;
				string argExportType = "DATE";
				int argExportLength = 8;
				string argExportFormat = "YYYY-MM-DD";
				bool argStandard = true;
				bool argUserVisible = true;

				// Column 40 is read a second time here, so one source date fills both the specimen
				// date and this separately exported test date in YYYY-MM-DD format.
				DefineBacLinkField(arg, ref BacLinkFields, "FIELD 40", argLongLabel, argDatabaseFieldName, argExportType, argExportLength, argExportFormat, ref DefInfo, ref AttInfo, argStandard, argUserVisible, "", "");

				// Sixty layouts are stored in slots 1 through 60, and the new array replaces any
				// layouts from an earlier configuration.
				Globals.ImportFileDrugs = new Type_ImportAntibioticFields[60 + 1];

				int i = 0;
				// 60 × 3 + 41 − 1 = 220, the last column of the sixtieth drug. The loop visits 41,
				// 44, …, 218, which is 60 steps, so i ends at 60 and matches the array's upper
				// bound exactly.
				int EndAntibioticsCol = 60 * 3 + 41 - 1; // Antibiotics begin at column 41, three fields each

				for (int ColIndex = 41; ColIndex <= EndAntibioticsCol; ColIndex += 3)
				{
					i += 1;
					// Only the three column names are set, so DrugTestMethod and the other members
					// keep the default values of the newly created array.
					Type_ImportAntibioticFields argImportField = Globals.ImportFileDrugs[i];
					// For the first drug, the name, result and qualitative result come from FIELD
					// 41, 42 and 43. For the sixtieth drug they come from FIELD 218, 219 and 220.
					argImportField.DrugNameField = string.Format("FIELD {0}", ColIndex.ToInvariant());
					argImportField.DrugResultField = string.Format("FIELD {0}", (ColIndex + 1).ToInvariant());
					argImportField.DrugQualResultField = string.Format("FIELD {0}", (ColIndex + 2).ToInvariant());
					Globals.ImportFileDrugs[i] = argImportField;
				}
			}

			/// <summary>
			/// Maps an export with Norwegian column headers. It keeps two drug layouts and appends
			/// eight extra address, requester, material, location and finding fields.
			/// </summary>
			public static void MICLIS()
			{
				int n_OldFields;
				const int drugLayoutCount = 2;
				// Array.Resize keeps any entries already in slots 0 to 2 and cuts off any beyond.
				// Members not assigned below, such as DrugCalnevioCode, therefore keep earlier
				// values. If the array is null, a new one is created.
				Array.Resize(ref ImportFileDrugs, drugLayoutCount + 1);

				Type_StandardFields inst = FieldNumber;
				// Institution and DateAdmission are not assigned in this method, so they keep
				// whatever source column an earlier configuration gave them.
				BacLinkFields[inst.LastName].ImportField.LocalFieldName = "Etternavn";
				BacLinkFields[inst.FirstName].ImportField.LocalFieldName = "Fornavn";
				BacLinkFields[inst.FullName].ImportField.LocalFieldName = "";
				BacLinkFields[inst.PatientNumber].ImportField.LocalFieldName = "Fødselsnr";
				BacLinkFields[inst.SpecimenNumber].ImportField.LocalFieldName = "Prøvenummer";
				BacLinkFields[inst.Sex].ImportField.LocalFieldName = "Kjønn";
				BacLinkFields[inst.DateOfBirth].ImportField.LocalFieldName = "Fødselsdato";
				BacLinkFields[inst.Age].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Location].ImportField.LocalFieldName = "Rekv-kode";
				BacLinkFields[inst.Department].ImportField.LocalFieldName = "";
				BacLinkFields[inst.LocationType].ImportField.LocalFieldName = "";
				BacLinkFields[inst.SpecimenDate].ImportField.LocalFieldName = "Mottatt";
				BacLinkFields[inst.SpecimenType].ImportField.LocalFieldName = "Materiale";
				BacLinkFields[inst.Organism].ImportField.LocalFieldName = "Funn";
				BacLinkFields[inst.IsolateNumber].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Serotype].ImportField.LocalFieldName = "";
				BacLinkFields[inst.BetaLactamase].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Comment].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Origin].ImportField.LocalFieldName = "";
				BacLinkFields[inst.TestMethod].ImportField.LocalFieldName = "";

				// Layout 1 reads a disk zone from "Sone" and its qualitative result from "Grad".
				// Layout 2 reads an MIC from "MIC" with no qualitative column. Both read the drug
				// name from "Antibiotikum".
				var arg1 = ImportFileDrugs[1];
				arg1.DrugNameField = "Antibiotikum";
				arg1.DrugResultField = "Sone";
				arg1.DrugQualResultField = "Grad";
				arg1.DrugTestMethod = DefaultPipInterpretation.DiskDiffusion;
				ImportFileDrugs[1] = arg1;

				var arg2 = ImportFileDrugs[2];
				arg2.DrugNameField = "Antibiotikum";
				arg2.DrugResultField = "MIC";
				arg2.DrugQualResultField = "";
				arg2.DrugTestMethod = DefaultPipInterpretation.Broth;
				ImportFileDrugs[2] = arg2;

				// With cntAdd = 8, an upper bound of 40 becomes 48, and the new fields take slots
				// 41 through 48 in arg3 to arg10.
				int cntAdd = 8;
				n_OldFields = ((Array)BacLinkFields).GetUpperBound(0);
				Array.Resize(ref BacLinkFields, (n_OldFields + cntAdd) + 1);

				int arg3 = ++n_OldFields;
				int arg4 = n_OldFields + 1;
				int arg5 = n_OldFields + 2;
				int arg6 = n_OldFields + 3;
				int arg7 = n_OldFields + 4;
				int arg8 = n_OldFields + 5;
				int arg9 = n_OldFields + 6;
				int arg10 = n_OldFields + 7;

				string argLocalFieldName = "Postnr";
				string argLongLabel = "Postnr";
				string argDatabaseFieldName = "POSTNR";
				string argExportType = "TEXT";
				int argExportLength = 4;
				string argExportFormat = "";
				bool argStandard = true;
				bool argUserVisible = true;
				string argFieldType = "";
				// The two DictionaryInfo locals are declared just before first use and, being
				// passed by ref, are shared by all eight DefineBacLinkField calls.
				DictionaryInfo DefInfo = default(DictionaryInfo);
				DictionaryInfo AttInfo = default(DictionaryInfo);
				// In this method the source column name and the long label are the same text for
				// every appended field.
				DefineBacLinkField(arg3, ref Globals.BacLinkFields, argLocalFieldName, argLongLabel, argDatabaseFieldName, argExportType, argExportLength, argExportFormat, ref DefInfo, ref AttInfo, argStandard, argUserVisible, argFieldType, "");

				string argLocalFieldName1 = "Poststed";
				string argLongLabel1 = "Poststed";
				string argDatabaseFieldName1 = "POSTSTED";
				string argExportType1 = "TEXT";
				int argExportLength1 = 15;
				bool argStandard1 = true;
				bool argUserVisible1 = true;
				DefineBacLinkField(arg4, ref Globals.BacLinkFields, argLocalFieldName1, argLongLabel1, argDatabaseFieldName1, argExportType1, argExportLength1, argExportFormat, ref DefInfo, ref AttInfo, argStandard1, argUserVisible1, argFieldType, "");

				string argLocalFieldName2 = "Rekv-etternavn";
				string argLongLabel2 = "Rekv-etternavn";
				string argDatabaseFieldName2 = "REKV-ETTER";
				string argExportType2 = "TEXT";
				int argExportLength2 = 25;
				bool argStandard2 = true;
				bool argUserVisible2 = true;
				DefineBacLinkField(arg5, ref Globals.BacLinkFields, argLocalFieldName2, argLongLabel2, argDatabaseFieldName2, argExportType2, argExportLength2, argExportFormat, ref DefInfo, ref AttInfo, argStandard2, argUserVisible2, argFieldType, "");

				string argLocalFieldName3 = "Rekv-fornavn";
				string argLongLabel3 = "Rekv-fornavn";
				string argDatabaseFieldName3 = "REKV-FOR";
				string argExportType3 = "TEXT";
				int argExportLength3 = 25;
				bool argStandard3 = true;
				bool argUserVisible3 = true;
				DefineBacLinkField(arg6, ref Globals.BacLinkFields, argLocalFieldName3, argLongLabel3, argDatabaseFieldName3, argExportType3, argExportLength3, argExportFormat, ref DefInfo, ref AttInfo, argStandard3, argUserVisible3, argFieldType, "");

				string argLocalFieldName4 = "Matr-kode";
				string argLongLabel4 = "Matr-kode";
				string argDatabaseFieldName4 = "MATR-KODE";
				string argExportType4 = "TEXT";
				// Export lengths run from 2 to 35, and each is a fixed export width for that
				// field's values.
				int argExportLength4 = 2;
				bool argStandard4 = true;
				bool argUserVisible4 = true;
				DefineBacLinkField(arg7, ref Globals.BacLinkFields, argLocalFieldName4, argLongLabel4, argDatabaseFieldName4, argExportType4, argExportLength4, argExportFormat, ref DefInfo, ref AttInfo, argStandard4, argUserVisible4, argFieldType, "");

				string argLocalFieldName5 = "Lok-kode";
				string argLongLabel5 = "Lok-kode";
				string argDatabaseFieldName5 = "LOK-KODE";
				string argExportType5 = "TEXT";
				int argExportLength5 = 2;
				bool argStandard5 = true;
				bool argUserVisible5 = true;
				DefineBacLinkField(arg8, ref Globals.BacLinkFields, argLocalFieldName5, argLongLabel5, argDatabaseFieldName5, argExportType5, argExportLength5, argExportFormat, ref DefInfo, ref AttInfo, argStandard5, argUserVisible5, argFieldType, "");

				string argLocalFieldName6 = "Lokalisasjon";
				string argLongLabel6 = "Lokalisasjon";
				string argDatabaseFieldName6 = "LOKALISASJ";
				string argExportType6 = "TEXT";
				int argExportLength6 = 35;
				bool argStandard6 = true;
				bool argUserVisible6 = true;
				DefineBacLinkField(arg9, ref Globals.BacLinkFields, argLocalFieldName6, argLongLabel6, argDatabaseFieldName6, argExportType6, argExportLength6, argExportFormat, ref DefInfo, ref AttInfo, argStandard6, argUserVisible6, argFieldType, "");

				string argLocalFieldName7 = "Funn-kode";
				string argLongLabel7 = "Funn-kode";
				string argDatabaseFieldName7 = "FUNN-KODE";
				string argExportType7 = "TEXT";
				int argExportLength7 = 4;
				bool argStandard7 = true;
				bool argUserVisible7 = true;
				DefineBacLinkField(arg10, ref Globals.BacLinkFields, argLocalFieldName7, argLongLabel7, argDatabaseFieldName7, argExportType7, argExportLength7, argExportFormat, ref DefInfo, ref AttInfo, argStandard7, argUserVisible7, argFieldType, "");
			}

			/// <summary>
			/// Maps a Copernico export, whose column names come from the TorroTec common
			/// field constants rather than literals. No extra fields are appended.
			/// </summary>
			public static void Copernico()
			{
				// A single layout in slot 1 covers every drug row. The new array of length 2
				// discards earlier layouts.
				int drugLayoutCount = 1;
				ImportFileDrugs = new Type_ImportAntibioticFields[drugLayoutCount + 1];

				Type_StandardFields inst = FieldNumber;
				// These column names resolve through the static imports of the TorroTec
				// common-field classes. Fields with no shared constant use qualified names or
				// literals.
				BacLinkFields[inst.LastName].ImportField.LocalFieldName = LastName;
				BacLinkFields[inst.FirstName].ImportField.LocalFieldName = FirstName;
				BacLinkFields[inst.FullName].ImportField.LocalFieldName = "";
				BacLinkFields[inst.PatientNumber].ImportField.LocalFieldName = PatientID;
				BacLinkFields[inst.SpecimenNumber].ImportField.LocalFieldName = TorroTec.CommonFields.Specimen.SpecimenNumber;
				BacLinkFields[inst.Sex].ImportField.LocalFieldName = Sex;
				BacLinkFields[inst.DateOfBirth].ImportField.LocalFieldName = DateOfBirth;
				BacLinkFields[inst.Age].ImportField.LocalFieldName = Age;
				BacLinkFields[inst.Location].ImportField.LocalFieldName = TorroTec.CommonFields.Location.Ward;
				BacLinkFields[inst.LocationType].ImportField.LocalFieldName = TorroTec.CommonFields.Location.WardType;
				BacLinkFields[inst.Department].ImportField.LocalFieldName = TorroTec.CommonFields.Location.Department;
				BacLinkFields[inst.SpecimenDate].ImportField.LocalFieldName = TorroTec.CommonFields.Specimen.SpecimenDate;
				BacLinkFields[inst.SpecimenType].ImportField.LocalFieldName = TorroTec.CommonFields.Specimen.SpecimenType;
				BacLinkFields[inst.Organism].ImportField.LocalFieldName = TorroTec.CommonFields.Microbiology.Organism;
				BacLinkFields[inst.Serotype].ImportField.LocalFieldName = "";
				BacLinkFields[inst.BetaLactamase].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Comment].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Origin].ImportField.LocalFieldName = "";
				// The test method is taken from the column named "MIC", the same column the drug
				// layout below reads as its result.
				BacLinkFields[inst.TestMethod].ImportField.LocalFieldName = "MIC";

				var arg = ImportFileDrugs[1];
				// ToUpper on the literal yields "ABX", the same header Meditech uses.
				arg.DrugNameField = "ABX".ToUpper();
				arg.DrugResultField = "MIC";
				arg.DrugQualResultField = "";
				// AutoDetect leaves the choice of interpretation to be made per value, since one
				// layout receives both zone and MIC results.
				arg.DrugTestMethod = DefaultPipInterpretation.AutoDetect;
				ImportFileDrugs[1] = arg;
			}

			/// <summary>
			/// Maps an export with upper-case headers. One auto-detected drug layout reads the drug
			/// from "ABX", a combined MIC or zone value from "MIC/KB_Z" and the interpretation from
			/// "S/R". Five visit and report fields are then appended.
			/// </summary>
			public static void Meditech()
			{
				int drugLayoutCount = 1;
				ImportFileDrugs = new Type_ImportAntibioticFields[drugLayoutCount + 1];

				Type_StandardFields inst = FieldNumber;

				BacLinkFields[inst.LastName].ImportField.LocalFieldName = "";
				BacLinkFields[inst.FirstName].ImportField.LocalFieldName = "";
				BacLinkFields[inst.FullName].ImportField.LocalFieldName = "PATIENT_NAME";
				BacLinkFields[inst.PatientNumber].ImportField.LocalFieldName = "MED_REC_NUMBER";
				BacLinkFields[inst.SpecimenNumber].ImportField.LocalFieldName = "SPECIMEN_NO";
				// Sex is spelled out through the Origin class here, while the other columns are
				// literals or qualified constants.
				BacLinkFields[inst.Sex].ImportField.LocalFieldName = TorroTec.CommonFields.Origin.Sex;
				BacLinkFields[inst.DateOfBirth].ImportField.LocalFieldName = "DOB";
				BacLinkFields[inst.Age].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Location].ImportField.LocalFieldName = "LOCATION";
				BacLinkFields[inst.LocationType].ImportField.LocalFieldName = "INP/OP";
				BacLinkFields[inst.Department].ImportField.LocalFieldName = "SERVICE";
				BacLinkFields[inst.SpecimenDate].ImportField.LocalFieldName = "COLL_DATE";
				BacLinkFields[inst.SpecimenType].ImportField.LocalFieldName = "SOURCE";
				BacLinkFields[inst.Organism].ImportField.LocalFieldName = TorroTec.CommonFields.Microbiology.Organism;
				BacLinkFields[inst.Serotype].ImportField.LocalFieldName = "";
				BacLinkFields[inst.BetaLactamase].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Comment].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Origin].ImportField.LocalFieldName = "";
				BacLinkFields[inst.TestMethod].ImportField.LocalFieldName = "SENS_TYPE";

				// Shortens the export widths of specimen number to 15 and location to 10 for this
				// format.
				BacLinkFields[inst.SpecimenNumber].ExportField.dbLength = 15;
				BacLinkFields[inst.Location].ExportField.dbLength = 10;
				// Admission date is mapped after the length changes. Order does not matter here
				// because each line writes a separate member.
				BacLinkFields[inst.DateAdmission].ImportField.LocalFieldName = "ADM_DATE";

				var arg = ImportFileDrugs[1];
				arg.DrugNameField = "ABX";
				arg.DrugResultField = "MIC/KB_Z";
				arg.DrugQualResultField = "S/R";
				arg.DrugTestMethod = DefaultPipInterpretation.AutoDetect;
				ImportFileDrugs[1] = arg;

				const int cntAdd = 5;
				int n_OldFields = ((Array)BacLinkFields).GetUpperBound(0);
				// checked makes an overflow of the new upper bound throw OverflowException instead
				// of wrapping to a negative length.
				Array.Resize(ref BacLinkFields, checked(n_OldFields + cntAdd) + 1);

				int arg1 = ++n_OldFields;
				int arg2 = n_OldFields + 1;
				int arg3 = n_OldFields + 2;
				int arg4 = n_OldFields + 3;
				int arg5 = n_OldFields + 4;

				// In this group the source column name and the database field name are the same,
				// except for the report date, which is stored as REPT_DATE.
				string argLocalFieldName = "ACCOUNT_NO";
				string argLongLabel = "Account number";
				string argDatabaseFieldName = "ACCOUNT_NO";
				string argExportType = "TEXT";
				int argExportLength = 10;
				string argExportFormat = "";
				bool argStandard = true;
				bool argUserVisible = true;
				string argFieldType = string.Empty;
				DictionaryInfo DefInfo = default(DictionaryInfo);
				DictionaryInfo AttInfo = default(DictionaryInfo);
				DefineBacLinkField(arg1, ref Globals.BacLinkFields, argLocalFieldName, argLongLabel, argDatabaseFieldName, argExportType, argExportLength, argExportFormat, ref DefInfo, ref AttInfo, argStandard, argUserVisible, argFieldType, "");
				string argLocalFieldName1 = "ROOM";
				string argLongLabel1 = "Room";
				string argDatabaseFieldName1 = "ROOM";
				string argExportType1 = "TEXT";
				int argExportLength1 = 10;
				bool argStandard1 = true;
				bool argUserVisible1 = true;
				DefineBacLinkField(arg2, ref Globals.BacLinkFields, argLocalFieldName1, argLongLabel1, argDatabaseFieldName1, argExportType1, argExportLength1, argExportFormat, ref DefInfo, ref AttInfo, argStandard1, argUserVisible1, argFieldType, "");
				string argLocalFieldName2 = "PROCEDURE";
				string argLongLabel2 = "procedure";
				string argDatabaseFieldName2 = "PROCEDURE";
				string argExportType2 = "TEXT";
				int argExportLength2 = 10;
				bool argStandard2 = true;
				bool argUserVisible2 = true;
				DefineBacLinkField(arg3, ref Globals.BacLinkFields, argLocalFieldName2, argLongLabel2, argDatabaseFieldName2, argExportType2, argExportLength2, argExportFormat, ref DefInfo, ref AttInfo, argStandard2, argUserVisible2, argFieldType, "");
				string argLocalFieldName3 = "REPORT_DATE";
				string argLongLabel3 = "Report date";
				string argDatabaseFieldName3 = "REPT_DATE";
				string argExportType3 = "DATE";
				int argExportLength3 = 8;
				// The only date field in this group, exported as M/D/Y with length 8. The other
				// four calls keep the empty argExportFormat.
				string argExportFormat1 = "M/D/Y";
				bool argStandard3 = true;
				bool argUserVisible3 = true;
				DefineBacLinkField(arg4, ref Globals.BacLinkFields, argLocalFieldName3, argLongLabel3, argDatabaseFieldName3, argExportType3, argExportLength3, argExportFormat1, ref DefInfo, ref AttInfo, argStandard3, argUserVisible3, argFieldType, "");
				string argLocalFieldName4 = "HCP";
				string argLongLabel4 = "HCP";
				string argDatabaseFieldName4 = "HCP";
				string argExportType4 = "TEXT";
				int argExportLength4 = 10;
				bool argStandard4 = true;
				bool argUserVisible4 = true;
				DefineBacLinkField(arg5, ref Globals.BacLinkFields, argLocalFieldName4, argLongLabel4, argDatabaseFieldName4, argExportType4, argExportLength4, argExportFormat, ref DefInfo, ref AttInfo, argStandard4, argUserVisible4, argFieldType, "");
			}

			/// <summary>
			/// Maps an export with translated specimen and organism columns and ODBC-suffixed date
			/// columns. One auto-detected drug layout reads its result from "ZoneSizeMIC" and its
			/// interpretation from "DrugResult". A single finalized-date field is appended.
			/// </summary>
			public static void SunQuest()
			{
				int drugLayoutCount = 1;
				ImportFileDrugs = new Type_ImportAntibioticFields[drugLayoutCount + 1];

				Type_StandardFields inst = FieldNumber;

				BacLinkFields[inst.LastName].ImportField.LocalFieldName = "";
				BacLinkFields[inst.FirstName].ImportField.LocalFieldName = "";
				BacLinkFields[inst.FullName].ImportField.LocalFieldName = "PtName";
				BacLinkFields[inst.PatientNumber].ImportField.LocalFieldName = "PtNumber";
				BacLinkFields[inst.SpecimenNumber].ImportField.LocalFieldName = "AccNumber";
				BacLinkFields[inst.Sex].ImportField.LocalFieldName = "PtSex";
				BacLinkFields[inst.DateOfBirth].ImportField.LocalFieldName = "BirthdateODBC";
				BacLinkFields[inst.Age].ImportField.LocalFieldName = "";
				// Institution is read from the hospital code column, and the SpecimenNumber and
				// Location export widths are narrowed further down.
				BacLinkFields[inst.Institution].ImportField.LocalFieldName = "HospCode";
				BacLinkFields[inst.Location].ImportField.LocalFieldName = "PtLoc";
				BacLinkFields[inst.LocationType].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Department].ImportField.LocalFieldName = "";
				BacLinkFields[inst.SpecimenDate].ImportField.LocalFieldName = "CollDateODBC";
				BacLinkFields[inst.SpecimenType].ImportField.LocalFieldName = "Specimen_Translation";
				BacLinkFields[inst.Organism].ImportField.LocalFieldName = "Organism_Translation";
				BacLinkFields[inst.Serotype].ImportField.LocalFieldName = "";
				BacLinkFields[inst.BetaLactamase].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Comment].ImportField.LocalFieldName = "";
				BacLinkFields[inst.Origin].ImportField.LocalFieldName = "";
				// The susceptibility method column is mapped to TestMethod, while the drug layout
				// itself uses AutoDetect.
				BacLinkFields[inst.TestMethod].ImportField.LocalFieldName = "SuscepMethod";

				BacLinkFields[inst.SpecimenNumber].ExportField.dbLength = 15;
				BacLinkFields[inst.Location].ExportField.dbLength = 10;

				var argImportDrug = ImportFileDrugs[1];
				argImportDrug.DrugNameField = "DrugName";
				argImportDrug.DrugResultField = "ZoneSizeMIC";
				argImportDrug.DrugQualResultField = "DrugResult";
				argImportDrug.DrugTestMethod = DefaultPipInterpretation.AutoDetect;
				ImportFileDrugs[1] = argImportDrug;

				// Adds one slot, so with an upper bound of 40 the finalized date takes index 41.
				int cntAdd = 1;
				int n_OldFields = ((Array)BacLinkFields).GetUpperBound(0);
				Array.Resize(ref BacLinkFields, (n_OldFields + cntAdd) + 1);

				int arg10 = ++n_OldFields;

				// Uses the same label, database name, type, length and M/D/Y format as the
				// finalized-date field in BDEpiCenterExport, read from this format's own
				// "FinalDateODBC" column.
				string argLocalFieldName6 = "FinalDateODBC";
				string argLongLabel6 = "Date finalized";
				string argDatabaseFieldName6 = "DATE_FINAL";
				string argExportType6 = "DATE";
				int argExportLength6 = 8;
				string argExportFormat2 = "M/D/Y";
				bool argStandard6 = true;
				bool argUserVisible6 = true;
				DictionaryInfo DefInfo = default(DictionaryInfo);
				DictionaryInfo AttInfo = default(DictionaryInfo);
				DefineBacLinkField(arg10, ref Globals.BacLinkFields, argLocalFieldName6, argLongLabel6, argDatabaseFieldName6, argExportType6, argExportLength6, argExportFormat2, ref DefInfo, ref AttInfo, argStandard6, argUserVisible6, "", "");
			}
		}
	}
}
