/*
 * The ENCRYPT command-line job: a protected copy of a data file, made with the protection
 * settings of the laboratory (encrypted, deleted and shifted fields; with no laboratory loaded,
 * the default settings), the same way the combine/export form protects a CALNEVIO file: the one
 * file is merged into a new file with patient information protected.
 */
using System.Collections.Generic;
using CALNEVIO.DataManipulationExtension;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal static void ProtectDataFileWithUserSettings(string theInputFilePath, string theInputFileName, string theOutputFilePath, string theOutputFileName)
        {
            var settings = Globals.Laboratory.EncryptionSettings;
            ManipulationLibraryExtension.MergeMultiple(new List<FileNameInfo> { new FileNameInfo(theInputFileName, theInputFilePath) }, new FileNameInfo(theOutputFileName, theOutputFilePath),
                hashPatientInfo: true, saltString: settings.SecretWord, encryptedTextFields: settings.EncryptedFields, deletedTextFields: settings.DeletedFields,
                hashOutputLength: settings.EncryptedFieldLength, includeUnderscores: settings.IncludeUnderscoresInProtectedValue, hexOutput: settings.HexadecimalProtectedValue,
                ageOption: settings.AgeProtection, dobOption: settings.DateOfBirthProtection, otherDateOption: settings.OtherDateProtection,
                addOrSubtractDays: settings.AddOrSubtractDays, addDays: settings.AddDays, shiftByDays: settings.ShiftDays);
        }
    }
}
