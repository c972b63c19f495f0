/*
 * The program's user settings (folders, fonts, languages, caliper port, SaTScan and export options).
 * Save and UpdateLocked go through TorroTec.SettingsTransaction, so several running copies of the
 * program never overwrite each other's changes.
 */
using System;
using System.Collections.Specialized;
using System.Configuration;
using System.Drawing;
using TorroTec;

namespace CALNEVIO.Properties
{
    internal sealed partial class Settings : ApplicationSettingsBase
    {
        /// <summary>
        /// One shared instance wrapped by ApplicationSettingsBase.Synchronized, so reads and writes
        /// from several threads go through a lock.
        /// </summary>
        public static Settings Default { get; } = (Settings)Synchronized(new Settings());

        /// <summary>
        /// Saves under the settings lock, retrying while another copy holds the file.
        /// </summary>
        public override void Save()
        {
            // KeepDefaultValues runs inside the lambda, so it runs under the lock right before
            // writing, on the values held at that moment.
            SettingsTransaction.SaveLocked(this, () => { KeepDefaultValues(); base.Save(); });
        }

        /// <summary>
        /// Reloads the stored values (keeping this copy's unsaved changes), applies the change and
        /// saves, all under the settings lock.
        /// </summary>
        public void UpdateLocked(Action<Settings> change)
        {
            // The lambda calls base.Save rather than Save, because Save would go through
            // SettingsTransaction a second time from inside this update.
            SettingsTransaction.UpdateLocked(this, change, () => { KeepDefaultValues(); base.Save(); });
        }

        /// <summary>
        /// Sets every value back to its default (Mono's Reset keeps the stored values).
        /// </summary>
        public new void Reset()
        {
            // Properties holds every declared setting. For example, MessagesCultureCode goes back
            // to "en" and CaliperBaudRate to 9600. Nothing is written to disk until Save or
            // UpdateLocked runs. Because this method hides the base one with new, a call made
            // through an ApplicationSettingsBase reference runs the base Reset instead.
            foreach (SettingsProperty property in Properties)
            {
                // A fresh SettingsPropertyValue holds the property's default, taken from its
                // DefaultSettingValue text and converted to the setting's type.
                this[property.Name] = new SettingsPropertyValue(property).PropertyValue;
            }
        }

        /// <summary>
        /// Mono's settings provider writes a value still at its default (or not yet read) as empty,
        /// so a later start reads "" instead of the default: each value is set to itself first.
        /// </summary>
        private void KeepDefaultValues()
        {
            // Only the values in PropertyValues are touched, and any setting outside it is left to
            // the provider.
            foreach (SettingsPropertyValue value in PropertyValues)
            {
                // Assigning the value to itself marks it as changed and no longer at its default,
                // so the provider writes the actual value instead of an empty one.
                value.PropertyValue = value.PropertyValue;
            }
        }

        /// <summary>
        /// True until the settings of an earlier version have been copied in (see
        /// CALNEVIO_Main.UpgradeSystemSettings).
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("True")]
        public bool UpgradeSettings { get => (bool)this[nameof(UpgradeSettings)]; set => this[nameof(UpgradeSettings)] = value; }

        // Folders; empty means the folder of that name below the program folder.
        [UserScopedSetting, DefaultSettingValue("")]
        public string DataPath { get => (string)this[nameof(DataPath)]; set => this[nameof(DataPath)] = value; }
        /// <summary>
        /// Like DataPath, each folder below is empty by default and is stored on its own.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("")]
        public string OutputPath { get => (string)this[nameof(OutputPath)]; set => this[nameof(OutputPath)] = value; }
        [UserScopedSetting, DefaultSettingValue("")]
        public string MacroPath { get => (string)this[nameof(MacroPath)]; set => this[nameof(MacroPath)] = value; }
        [UserScopedSetting, DefaultSettingValue("")]
        public string CodePath { get => (string)this[nameof(CodePath)]; set => this[nameof(CodePath)] = value; }
        [UserScopedSetting, DefaultSettingValue("")]
        public string ConfigurationPath { get => (string)this[nameof(ConfigurationPath)]; set => this[nameof(ConfigurationPath)] = value; }
        [UserScopedSetting, DefaultSettingValue("")]
        public string LanguagePath { get => (string)this[nameof(LanguagePath)]; set => this[nameof(LanguagePath)] = value; }
        [UserScopedSetting, DefaultSettingValue("")]
        public string DocumentPath { get => (string)this[nameof(DocumentPath)]; set => this[nameof(DocumentPath)] = value; }
        [UserScopedSetting, DefaultSettingValue("")]
        public string GARRARIX_ExportPath { get => (string)this[nameof(GARRARIX_ExportPath)]; set => this[nameof(GARRARIX_ExportPath)] = value; }
        /// <summary>
        /// These three paths are separate settings, so changing one leaves the other two as they
        /// were.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("")]
        public string AMASS_Path { get => (string)this[nameof(AMASS_Path)]; set => this[nameof(AMASS_Path)] = value; }
        [UserScopedSetting, DefaultSettingValue("")]
        public string AMASS3_Path { get => (string)this[nameof(AMASS3_Path)]; set => this[nameof(AMASS3_Path)] = value; }
        [UserScopedSetting, DefaultSettingValue("")]
        public string AMASS_3_1_Path { get => (string)this[nameof(AMASS_3_1_Path)]; set => this[nameof(AMASS_3_1_Path)] = value; }

        /// <summary>
        /// Data files opened last, most recent first.
        /// </summary>
        [UserScopedSetting]
        public StringCollection RecentDataFiles { get => (StringCollection)this[nameof(RecentDataFiles)]; set => this[nameof(RecentDataFiles)] = value; }
        /// <summary>
        /// A single string, empty by default. RecentDataFiles above has no DefaultSettingValue,
        /// unlike the other settings here.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("")]
        public string DataFileFavorites { get => (string)this[nameof(DataFileFavorites)]; set => this[nameof(DataFileFavorites)] = value; }

        // Languages and dates
        [UserScopedSetting, DefaultSettingValue("en")]
        public string MessagesCultureCode { get => (string)this[nameof(MessagesCultureCode)]; set => this[nameof(MessagesCultureCode)] = value; }
        /// <summary>
        /// A .NET custom format pattern: two-digit day, two-digit month and two-digit year,
        /// separated by slashes.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("dd/MM/yy")]
        public string DefaultDateFormat { get => (string)this[nameof(DefaultDateFormat)]; set => this[nameof(DefaultDateFormat)] = value; }
        /// <summary>
        /// Defaults to True and is stored apart from DefaultDateFormat, whose default uses a
        /// two-digit year.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("True")]
        public bool DateFormatFourDigitYear { get => (bool)this[nameof(DateFormatFourDigitYear)]; set => this[nameof(DateFormatFourDigitYear)] = value; }
        /// <summary>
        /// Each culture code is its own setting and defaults to "en", so changing one list's
        /// language leaves the others as they are.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("en")]
        public string AntibioticsCultureCode { get => (string)this[nameof(AntibioticsCultureCode)]; set => this[nameof(AntibioticsCultureCode)] = value; }
        [UserScopedSetting, DefaultSettingValue("en")]
        public string OrganismsCultureCode { get => (string)this[nameof(OrganismsCultureCode)]; set => this[nameof(OrganismsCultureCode)] = value; }
        [UserScopedSetting, DefaultSettingValue("en")]
        public string SpecimensCultureCode { get => (string)this[nameof(SpecimensCultureCode)]; set => this[nameof(SpecimensCultureCode)] = value; }
        [UserScopedSetting, DefaultSettingValue("en")]
        public string CountriesCultureCode { get => (string)this[nameof(CountriesCultureCode)]; set => this[nameof(CountriesCultureCode)] = value; }
        [UserScopedSetting, DefaultSettingValue("en")]
        public string DataFieldsCultureCode { get => (string)this[nameof(DataFieldsCultureCode)]; set => this[nameof(DataFieldsCultureCode)] = value; }
        [UserScopedSetting, DefaultSettingValue("en")]
        public string CodeListsCultureCode { get => (string)this[nameof(CodeListsCultureCode)]; set => this[nameof(CodeListsCultureCode)] = value; }
        [UserScopedSetting, DefaultSettingValue("en")]
        public string ExpertRulesCultureCode { get => (string)this[nameof(ExpertRulesCultureCode)]; set => this[nameof(ExpertRulesCultureCode)] = value; }
        [UserScopedSetting, DefaultSettingValue("en")]
        public string ReportsCultureCode { get => (string)this[nameof(ReportsCultureCode)]; set => this[nameof(ReportsCultureCode)] = value; }
        /// <summary>
        /// Defaults to the text "CALNEVIO".
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("CALNEVIO")]
        public string AntibioticCodes { get => (string)this[nameof(AntibioticCodes)]; set => this[nameof(AntibioticCodes)] = value; }

        // Fonts
        [UserScopedSetting, DefaultSettingValue("Microsoft Sans Serif, 8.25pt")]
        public Font SysScreenFont { get => (Font)this[nameof(SysScreenFont)]; set => this[nameof(SysScreenFont)] = value; }
        /// <summary>
        /// Each font is stored as text such as "Microsoft Sans Serif, 8.25pt" and converted to a
        /// Font when read. Reset brings back exactly this family and point size.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("Microsoft Sans Serif, 8.25pt")]
        public Font AnalysisReportsFont { get => (Font)this[nameof(AnalysisReportsFont)]; set => this[nameof(AnalysisReportsFont)] = value; }
        [UserScopedSetting, DefaultSettingValue("Microsoft Sans Serif, 8.25pt")]
        public Font ClinicalReportsFont { get => (Font)this[nameof(ClinicalReportsFont)]; set => this[nameof(ClinicalReportsFont)] = value; }
        [UserScopedSetting, DefaultSettingValue("Microsoft Sans Serif, 8.25pt")]
        public Font PrinterAnalysisFont { get => (Font)this[nameof(PrinterAnalysisFont)]; set => this[nameof(PrinterAnalysisFont)] = value; }
        [UserScopedSetting, DefaultSettingValue("Microsoft Sans Serif, 8.25pt")]
        public Font PrinterReportFont { get => (Font)this[nameof(PrinterReportFont)]; set => this[nameof(PrinterReportFont)] = value; }

        // Data entry and the caliper on a serial port
        [UserScopedSetting, DefaultSettingValue("")]
        public string LastDataEntryOriginSelection { get => (string)this[nameof(LastDataEntryOriginSelection)]; set => this[nameof(LastDataEntryOriginSelection)] = value; }
        /// <summary>
        /// Defaults to False, so the caliper is off until it is turned on.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("False")]
        public bool Caliper { get => (bool)this[nameof(Caliper)]; set => this[nameof(Caliper)] = value; }
        /// <summary>
        /// The caliper defaults are port number 1, 9600 baud, 8 data bits, parity 0 and 1 stop bit,
        /// each kept as an int.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("1")]
        public int CaliperComPortNumber { get => (int)this[nameof(CaliperComPortNumber)]; set => this[nameof(CaliperComPortNumber)] = value; }
        [UserScopedSetting, DefaultSettingValue("9600")]
        public int CaliperBaudRate { get => (int)this[nameof(CaliperBaudRate)]; set => this[nameof(CaliperBaudRate)] = value; }
        [UserScopedSetting, DefaultSettingValue("8")]
        public int CaliperDataBits { get => (int)this[nameof(CaliperDataBits)]; set => this[nameof(CaliperDataBits)] = value; }
        [UserScopedSetting, DefaultSettingValue("0")]
        public int CaliperParity { get => (int)this[nameof(CaliperParity)]; set => this[nameof(CaliperParity)] = value; }
        [UserScopedSetting, DefaultSettingValue("1")]
        public int CaliperStopBits { get => (int)this[nameof(CaliperStopBits)]; set => this[nameof(CaliperStopBits)] = value; }
        /// <summary>
        /// Empty by default.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("")]
        public string CaliperStrippedCharacters { get => (string)this[nameof(CaliperStrippedCharacters)]; set => this[nameof(CaliperStrippedCharacters)] = value; }

        // SaTScan and cluster alerts
        [UserScopedSetting, DefaultSettingValue("True")]
        public bool Allow64BitSaTScan { get => (bool)this[nameof(Allow64BitSaTScan)]; set => this[nameof(Allow64BitSaTScan)] = value; }
        /// <summary>
        /// This and the flags below default to False, so Reset turns all of them off.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("False")]
        public bool UseFirstIsolateForProSimPro { get => (bool)this[nameof(UseFirstIsolateForProSimPro)]; set => this[nameof(UseFirstIsolateForProSimPro)] = value; }
        [UserScopedSetting, DefaultSettingValue("False")]
        public bool VerboseSaTScanLog { get => (bool)this[nameof(VerboseSaTScanLog)]; set => this[nameof(VerboseSaTScanLog)] = value; }
        [UserScopedSetting, DefaultSettingValue("False")]
        public bool SaTScanKeepTempFilesForDebugging { get => (bool)this[nameof(SaTScanKeepTempFilesForDebugging)]; set => this[nameof(SaTScanKeepTempFilesForDebugging)] = value; }
        [UserScopedSetting, DefaultSettingValue("False")]
        public bool SaTScanReplicate56Baseline { get => (bool)this[nameof(SaTScanReplicate56Baseline)]; set => this[nameof(SaTScanReplicate56Baseline)] = value; }
        [UserScopedSetting, DefaultSettingValue("False")]
        public bool SaTScanReplicate56BehaviorMetaFiles { get => (bool)this[nameof(SaTScanReplicate56BehaviorMetaFiles)]; set => this[nameof(SaTScanReplicate56BehaviorMetaFiles)] = value; }
        [UserScopedSetting, DefaultSettingValue("False")]
        public bool ClusterAlertsCleanupLogFile { get => (bool)this[nameof(ClusterAlertsCleanupLogFile)]; set => this[nameof(ClusterAlertsCleanupLogFile)] = value; }

        // DHIS2 export
        [UserScopedSetting, DefaultSettingValue("")]
        public string DHIS2_ParentUID { get => (string)this[nameof(DHIS2_ParentUID)]; set => this[nameof(DHIS2_ParentUID)] = value; }
        /// <summary>
        /// Together with the empty DHIS2_ParentUID above, a 0 here is the starting state for the
        /// DHIS2 export.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("0")]
        public int DHIS2_ParentLevel { get => (int)this[nameof(DHIS2_ParentLevel)]; set => this[nameof(DHIS2_ParentLevel)] = value; }
    }
}
