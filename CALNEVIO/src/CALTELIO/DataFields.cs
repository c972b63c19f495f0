/*
 * Declares one static map per EGASP export column, each pairing a CALNEVIO field name, taken
 * either from CommonFields or given as a literal, with an export column name and a maximum width.
 * AllFields is built from the class type by the base class's GenerateAllFieldsDictionary and is
 * keyed by CALNEVIO field name, and FieldsWithCodeLists lists the 51 maps that need codelists.
 * DataCheckAndMonitoringReport uses these maps' Export_Name values both as column names in the
 * temporary table and as report headers. Static initializers run in textual order, so the two
 * collections at the end are built only after every map above them has been assigned.
 */
using System.Collections.Generic;
using TorroTec;

namespace CALNEVIO.CALTELIO
{
    /// <summary>
    /// Maps each CALNEVIO field name to its EGASP export column and the maximum width of that column.
    /// </summary>
    internal class DataFields : ExportDataFieldsBase
    {
        /// <summary>
        /// Each map takes three arguments in this order: the CALNEVIO field, the export column name,
        /// then the maximum width. The value 3 limits the country column to three characters.
        /// </summary>
        public static ExportDataFieldMap Country { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.Country_A, "id_country", 3);
        /// <summary>
        /// The mandatory-field check reports every record whose pt_id is blank, and the detail
        /// sheet uses pt_id as an identifying column for every issue.
        /// </summary>
        public static ExportDataFieldMap PatientID { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.PatientID, "pt_id", 15);
        /// <summary>
        /// Both the CALNEVIO and the export name are literals here. The data check requires the
        /// egasp_id column and shows it on every issue row.
        /// </summary>
        public static ExportDataFieldMap EGASP_ID { get; private set; } = new ExportDataFieldMap("EGASP_ID", "egasp_id", 10);
        /// <summary>
        /// Width 1 like the coded fields, but this map is not in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap RepeatPatient { get; private set; } = new ExportDataFieldMap("REPEAT_PT", "repeat", 1);
        /// <summary>
        /// id_site is one of the mandatory columns, so a blank value is reported as missing.
        /// </summary>
        public static ExportDataFieldMap SentinalClinicCode { get; private set; } = new ExportDataFieldMap("ID_SITE", "id_site", 4);
        /// <summary>
        /// date_c is mandatory. When the database returns it as a DateTime, the report formats it
        /// with Constants.s_dateFormatString; otherwise it is shown as stored.
        /// </summary>
        public static ExportDataFieldMap SpecimenDate { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenDate, "date_c", 10);
        /// <summary>
        /// Sex is both a mandatory column in the data check and one of the FieldsWithCodeLists
        /// entries.
        /// </summary>
        public static ExportDataFieldMap Sex { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.Sex, "sex", 1);
        /// <summary>
        /// Width 1 holds a single code character, and this map is in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap GenderIdentity { get; private set; } = new ExportDataFieldMap("GEND_IDENT", "giden", 1);
        /// <summary>
        /// The source is the numeric specimen type field from CommonFields. It is mandatory in the
        /// data check, but unlike most width-1 maps it is not in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap SpecimenType { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.SpecimenTypeNumeric, "anat", 1);
        /// <summary>
        /// This map has an empty CALNEVIO field name and a width of 0, so it has no source field.
        /// Check how the generated dictionary handles an empty key before adding another entry like
        /// this.
        /// </summary>
        public static ExportDataFieldMap OtherSpecimenType { get; private set; } = new ExportDataFieldMap(string.Empty, "anatspc", 0);
        /// <summary>
        /// Age is mandatory in the data check; width 3 allows values up to three characters, such
        /// as 105.
        /// </summary>
        public static ExportDataFieldMap Age { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.Age, "age", 3);
        /// <summary>
        /// The CALNEVIO name and the export name differ in wording here; lookups use the exact
        /// strings given, not the property name.
        /// </summary>
        public static ExportDataFieldMap Ethnicity { get; private set; } = new ExportDataFieldMap("PLACEBIRTH", "ethnic", 1);
        /// <summary>
        /// The five discharge maps from here onward are all width 1, and all are in
        /// FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap DischargeFromUrethra { get; private set; } = new ExportDataFieldMap("DISCHURETH", "disur", 1);
        public static ExportDataFieldMap DischargeFromVagina { get; private set; } = new ExportDataFieldMap("DISCHVAGIN", "disvg", 1);
        public static ExportDataFieldMap DischargeFromAnus { get; private set; } = new ExportDataFieldMap("DISCHANAL", "disan", 1);
        public static ExportDataFieldMap DischargeOral { get; private set; } = new ExportDataFieldMap("DISCHORAL", "disor", 1);
        public static ExportDataFieldMap DischargeNotSpecified { get; private set; } = new ExportDataFieldMap("DISCHNOTSP", "disns", 1);
        /// <summary>
        /// The pain maps from here to PainRectal are single-character coded columns, and each is in
        /// FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap PainSex { get; private set; } = new ExportDataFieldMap("PAINSEX", "painsex", 1);
        public static ExportDataFieldMap PainAbd { get; private set; } = new ExportDataFieldMap("PAINABD", "painabd", 1);
        public static ExportDataFieldMap PainTestes { get; private set; } = new ExportDataFieldMap("PAINTESTES", "paintest", 1);
        public static ExportDataFieldMap PainUrination { get; private set; } = new ExportDataFieldMap("PAINURINAT", "painur", 1);
        public static ExportDataFieldMap PainRectal { get; private set; } = new ExportDataFieldMap("PAINRECTAL", "painrec", 1);
        /// <summary>
        /// Width-1 coded symptom column, included in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap Tenesmus { get; private set; } = new ExportDataFieldMap("TENESMO", "tenesmo", 1);
        public static ExportDataFieldMap AnorectalBleeding { get; private set; } = new ExportDataFieldMap("ARBLEED", "arbleed", 1);
        public static ExportDataFieldMap SoreThroat { get; private set; } = new ExportDataFieldMap("SOART", "soart", 1);
        /// <summary>
        /// Coded flag whose free-text partner follows in SymptomsOtherSpecified; only the flag is
        /// in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap SymptomsOther { get; private set; } = new ExportDataFieldMap("SYMPOTH", "sympoth", 1);
        /// <summary>
        /// Free-text "specified" and "other" columns use the shared 25-character limit from
        /// Constants, so changing that constant widens all of them together.
        /// </summary>
        public static ExportDataFieldMap SymptomsOtherSpecified { get; private set; } = new ExportDataFieldMap("SYMP_SPC", "symp_spc", CALTELIO.Constants.s_textMaxLength25);
        /// <summary>
        /// Coded diagnosis column; its free-text partner OtherDiagnosis follows with the
        /// 25-character limit.
        /// </summary>
        public static ExportDataFieldMap Diagnosis { get; private set; } = new ExportDataFieldMap("DIAGNOSIS", "diag", 1);
        public static ExportDataFieldMap OtherDiagnosis { get; private set; } = new ExportDataFieldMap("OTHDIAG", "othdiag", CALTELIO.Constants.s_textMaxLength25);
        /// <summary>
        /// Each treatment has a width-1 coded column and a matching free-text _oth column; only the
        /// coded ones are in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap Treatment1 { get; private set; } = new ExportDataFieldMap("TRMT1", "trmt1", 1);
        public static ExportDataFieldMap Treatment1_Other { get; private set; } = new ExportDataFieldMap("TRMT1_OTH", "trmt1_oth", CALTELIO.Constants.s_textMaxLength25);
        public static ExportDataFieldMap Treatment2 { get; private set; } = new ExportDataFieldMap("TRMT2", "trmt2", 1);
        public static ExportDataFieldMap Treatment2_Other { get; private set; } = new ExportDataFieldMap("TRMT2_OTH", "trmt2_oth", CALTELIO.Constants.s_textMaxLength25);
        /// <summary>
        /// Coded outcome column, included in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap TreatmentOutcome { get; private set; } = new ExportDataFieldMap("TRMTOUT", "trmtout", 1);
        public static ExportDataFieldMap FollowUpVisit { get; private set; } = new ExportDataFieldMap("FOL_UP_VIS", "fuvis", 1);
        public static ExportDataFieldMap TestOfCure { get; private set; } = new ExportDataFieldMap("TEST_CURE", "toc", 1);
        public static ExportDataFieldMap TestOfCure2 { get; private set; } = new ExportDataFieldMap("TEST_CURE2", "toc2", 1);
        /// <summary>
        /// Exported as "antibiot", a name that differs from the CALNEVIO name "ABX_USE_2W"; the
        /// specified text goes to antibiot_spc.
        /// </summary>
        public static ExportDataFieldMap AbxUse2Weeks { get; private set; } = new ExportDataFieldMap("ABX_USE_2W", "antibiot", 1);
        public static ExportDataFieldMap AbxUse2WeeksSpecified { get; private set; } = new ExportDataFieldMap("ABX_USE_SP", "antibiot_spc", CALTELIO.Constants.s_textMaxLength25);
        /// <summary>
        /// Width-1 coded column, included in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap Travel30D { get; private set; } = new ExportDataFieldMap("TRAVEL_30D", "travel", 1);
        public static ExportDataFieldMap SexWith { get; private set; } = new ExportDataFieldMap("SEXWITH", "sexwith", 1);
        /// <summary>
        /// Width 1 even though it is exported as part_n, and this map is not in
        /// FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap SexPartners30D { get; private set; } = new ExportDataFieldMap("SEXPART30D", "part_n", 1);
        /// <summary>
        /// The coded partner-ethnicity column goes to ethnic2, and its free text goes to eth2spc
        /// below.
        /// </summary>
        public static ExportDataFieldMap SexPartnersEthnicity30D { get; private set; } = new ExportDataFieldMap("SEXETHN30D", "ethnic2", 1);
        public static ExportDataFieldMap SexPartnersEthnicitySpecified { get; private set; } = new ExportDataFieldMap("SEXETHNSPC", "eth2spc", CALTELIO.Constants.s_textMaxLength25);
        /// <summary>
        /// The seven sexual-practice maps from here are exported as vag, anal1 to anal3 and oral1
        /// to oral3, each with width 1 and each in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap SexVagina { get; private set; } = new ExportDataFieldMap("SEX_VAGINA", "vag", 1);
        public static ExportDataFieldMap SexAnalReceptive { get; private set; } = new ExportDataFieldMap("SEX_ANALRE", "anal1", 1);
        public static ExportDataFieldMap SexAnalInsertive { get; private set; } = new ExportDataFieldMap("SEX_ANALIN", "anal2", 1);
        public static ExportDataFieldMap SexAnalNotSpecified { get; private set; } = new ExportDataFieldMap("SEX_ANALNS", "anal3", 1);
        public static ExportDataFieldMap SexOralReceptive { get; private set; } = new ExportDataFieldMap("SEX_ORALRE", "oral1", 1);
        public static ExportDataFieldMap SexOralInsertive { get; private set; } = new ExportDataFieldMap("SEX_ORALIN", "oral2", 1);
        public static ExportDataFieldMap SexOralNotSpecified { get; private set; } = new ExportDataFieldMap("SEX_ORALNS", "oral3", 1);
        /// <summary>
        /// The STI maps from here to OtherSTI are width-1 coded columns listed in
        /// FieldsWithCodeLists; OtherSTISpecified holds the matching free text.
        /// </summary>
        public static ExportDataFieldMap OtherSTIsPresent { get; private set; } = new ExportDataFieldMap("OTH_STI", "sti", 1);
        public static ExportDataFieldMap GenitalUlcerDisease { get; private set; } = new ExportDataFieldMap("GEN_UL_DIS", "guld", 1);
        public static ExportDataFieldMap GenitalWarts { get; private set; } = new ExportDataFieldMap("GEN_WARTS", "gwar", 1);
        public static ExportDataFieldMap Chlamydia { get; private set; } = new ExportDataFieldMap("CHLAMYDIA", "chla", 1);
        public static ExportDataFieldMap MycoplasmaGenitalium { get; private set; } = new ExportDataFieldMap("MYCOP_GENI", "mgn", 1);
        public static ExportDataFieldMap GenitalHerpes { get; private set; } = new ExportDataFieldMap("GEN_HERPES", "hsv", 1);
        public static ExportDataFieldMap HIV { get; private set; } = new ExportDataFieldMap("HIV_INF", "hiv", 1);
        public static ExportDataFieldMap LGV { get; private set; } = new ExportDataFieldMap("LGV_INF", "lgv", 1);
        public static ExportDataFieldMap SYPH { get; private set; } = new ExportDataFieldMap("SYPH", "syph", 1);
        public static ExportDataFieldMap Trichomoniasis { get; private set; } = new ExportDataFieldMap("TRICHOMON", "trich", 1);
        public static ExportDataFieldMap OtherSTI { get; private set; } = new ExportDataFieldMap("OTHUNL_STI", "stioth", 1);
        public static ExportDataFieldMap OtherSTISpecified { get; private set; } = new ExportDataFieldMap("OTH_STI_SP", "stioth_spc", CALTELIO.Constants.s_textMaxLength25);
        /// <summary>
        /// id_labo has width 4, the same as id_site.
        /// </summary>
        public static ExportDataFieldMap Laboratory { get; private set; } = new ExportDataFieldMap("EGASP_LAB", "id_labo", 4);
        /// <summary>
        /// The date columns here use width 10 for yyyy-MM-dd, like the specimen date and AST date
        /// columns.
        /// </summary>
        public static ExportDataFieldMap DateReceived { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.DateReceived, "date_r", 10);
        /// <summary>
        /// Literal CALNEVIO name "DATE_GRAM" with a 10-character date column.
        /// </summary>
        public static ExportDataFieldMap DateOfGramStain { get; private set; } = new ExportDataFieldMap("DATE_GRAM", "date_gram", 10);
        /// <summary>
        /// Width-1 coded Gram result, included in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap Gram { get; private set; } = new ExportDataFieldMap("GRAM_RSLT", "gram", 1);
        /// <summary>
        /// Both specimen-quality maps, this one and SpecimenQualityBeforeTesting, are in
        /// FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap SpecimenQualityBeforeCulture { get; private set; } = new ExportDataFieldMap("SPECQUALBC", "specqual", 1);
        /// <summary>
        /// date_cult is another 10-character date column.
        /// </summary>
        public static ExportDataFieldMap DateOfCultureResult { get; private set; } = new ExportDataFieldMap("DATE_CULT", "date_cult", 10);
        /// <summary>
        /// cult is filled from the CommonFields organism field with width 1, and this map is not in
        /// FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap CultureResult { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Organism, "cult", 1);
        public static ExportDataFieldMap SpecimenQualityBeforeTesting { get; private set; } = new ExportDataFieldMap("SPECQUALBT", "specqual2", 1);
        /// <summary>
        /// Ten characters fits exactly the Constants date format, for example "2023-04-01".
        /// </summary>
        public static ExportDataFieldMap DateAST { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.AST_Date, "date_ast", 10);  // yyyy-MM-dd
        /// <summary>
        /// Width-1 coded column, included in FieldsWithCodeLists.
        /// </summary>
        public static ExportDataFieldMap Retested { get; private set; } = new ExportDataFieldMap("RETESTED", "retest", 1);
        /// <summary>
        /// date_conf uses the same 10-character date width as the other date columns.
        /// </summary>
        public static ExportDataFieldMap DateOfConfirmation { get; private set; } = new ExportDataFieldMap("DATE_CONF", "date_conf", 10);
        /// <summary>
        /// Other antibiotic names use the shared 20-character limit rather than 25.
        /// </summary>
        public static ExportDataFieldMap OtherAntibioticName { get; private set; } = new ExportDataFieldMap("ATB_OTH", "atb_oth", CALTELIO.Constants.s_textMaxLength20);
        /// <summary>
        /// Shares the 20-character limit with OtherAntibioticName but exports to its own atb_oth1
        /// column.
        /// </summary>
        public static ExportDataFieldMap OtherAntibioticName1 { get; private set; } = new ExportDataFieldMap("ATB_OTH1", "atb_oth1", CALTELIO.Constants.s_textMaxLength20);
        /// <summary>
        /// Last of the 51 FieldsWithCodeLists entries, which matches that list's initial capacity.
        /// </summary>
        public static ExportDataFieldMap NaatNeisseriaGonorrhoea { get; private set; } = new ExportDataFieldMap("NAAT_NG", "naat_ng", 1);
        /// <summary>
        /// CLSI and EUCAST versions of the same test write to one column, "cfm" here. If a record
        /// has both, they compete for the same output cell. The width of 6 fits the longest
        /// accepted MIC value, such as "0.001" or "1024".
        /// </summary>
        public static ExportDataFieldMap Cefixime_MIC_CLSI { get; private set; } = new ExportDataFieldMap("CFM_NM", "cfm", 6);
        /// <summary>
        /// The _1 columns take the Etest readings, and the plain columns take the other MIC
        /// readings.
        /// </summary>
        public static ExportDataFieldMap Cefixime_Etest_CLSI { get; private set; } = new ExportDataFieldMap("CFM_NE", "cfm_1", 6);
        /// <summary>
        /// Shares the export name "cfm" with Cefixime_MIC_CLSI. The MIC check looks columns up
        /// through the CLSI map's export name, so values written through this map are checked as
        /// well.
        /// </summary>
        public static ExportDataFieldMap Cefixime_MIC_EUCAST { get; private set; } = new ExportDataFieldMap("CFM_EM", "cfm", 6);
        /// <summary>
        /// Shares cfm_1 with Cefixime_Etest_CLSI, so the Etest check on that column covers this map
        /// too.
        /// </summary>
        public static ExportDataFieldMap Cefixime_Etest_EUCAST { get; private set; } = new ExportDataFieldMap("CFM_EE", "cfm_1", 6);
        /// <summary>
        /// Ceftriaxone uses the same four-map pattern as cefixime: the MIC maps go to cro and the
        /// Etest maps to cro_1.
        /// </summary>
        public static ExportDataFieldMap Ceftriaxone_MIC_CLSI { get; private set; } = new ExportDataFieldMap("CRO_NM", "cro", 6);
        public static ExportDataFieldMap Ceftriaxone_Etest_CLSI { get; private set; } = new ExportDataFieldMap("CRO_NE", "cro_1", 6);
        public static ExportDataFieldMap Ceftriaxone_MIC_EUCAST { get; private set; } = new ExportDataFieldMap("CRO_EM", "cro", 6);
        public static ExportDataFieldMap Ceftriaxone_Etest_EUCAST { get; private set; } = new ExportDataFieldMap("CRO_EE", "cro_1", 6);
        /// <summary>
        /// Azithromycin follows the same pattern, with azm for MIC and azm_1 for Etest.
        /// </summary>
        public static ExportDataFieldMap Azithromycin_MIC_CLSI { get; private set; } = new ExportDataFieldMap("AZM_NM", "azm", 6);
        public static ExportDataFieldMap Azithromycin_Etest_CLSI { get; private set; } = new ExportDataFieldMap("AZM_NE", "azm_1", 6);
        public static ExportDataFieldMap Azithromycin_MIC_EUCAST { get; private set; } = new ExportDataFieldMap("AZM_EM", "azm", 6);
        public static ExportDataFieldMap Azithromycin_Etest_EUCAST { get; private set; } = new ExportDataFieldMap("AZM_EE", "azm_1", 6);
        /// <summary>
        /// Gentamicin follows the same pattern, with gen for MIC and gen_1 for Etest.
        /// </summary>
        public static ExportDataFieldMap Gentamicin_MIC_CLSI { get; private set; } = new ExportDataFieldMap("GEN_NM", "gen", 6);
        public static ExportDataFieldMap Gentamicin_Etest_CLSI { get; private set; } = new ExportDataFieldMap("GEN_NE", "gen_1", 6);
        public static ExportDataFieldMap Gentamicin_MIC_EUCAST { get; private set; } = new ExportDataFieldMap("GEN_EM", "gen", 6);
        /// <summary>
        /// Last of the Etest maps; each of the four Etest columns, from cfm_1 to gen_1, has one
        /// CLSI and one EUCAST source.
        /// </summary>
        public static ExportDataFieldMap Gentamicin_Etest_EUCAST { get; private set; } = new ExportDataFieldMap("GEN_EE", "gen_1", 6);
        /// <summary>
        /// Ciprofloxacin has no Etest entries, so nothing is written to a cip_1 column.
        /// </summary>
        public static ExportDataFieldMap Ciprofloxacin_MIC_CLSI { get; private set; } = new ExportDataFieldMap("CIP_NM", "cip", 6);
        /// <summary>
        /// Shares "cip" with the CLSI map, so the data check on cip covers it. This is the last
        /// map; static initializers run in textual order, so a new map must be declared above
        /// AllFields and FieldsWithCodeLists or those would see it as null.
        /// </summary>
        public static ExportDataFieldMap Ciprofloxacin_MIC_EUCAST { get; private set; } = new ExportDataFieldMap("CIP_EM", "cip", 6);


        /// <summary>
        /// Dictionary of all WHO-EGASP export data entry field maps, keyed by their Internal CALNEVIO Field Name.
        /// 
        /// Note that multiple CALNEVIO fields may map to the same Export field name, for output purposes (e.g. "CFM_NM" & "CFM_EM").
        /// They will be distinct ExportDataFieldMap entries keyed by different CALNEVIO names in this dictionary.
        /// </summary>
        public static readonly Dictionary<string, List<ExportDataFieldMap>> AllFields = ExportDataFieldsBase.GenerateAllFieldsDictionary(typeof(DataFields));

        // Fields we have to deal with codelists for
        public static readonly List<ExportDataFieldMap> FieldsWithCodeLists = new List<ExportDataFieldMap>(51)
        {
            GenderIdentity,
            Ethnicity,
            DischargeFromUrethra,
            DischargeFromVagina,
            DischargeFromAnus,
            DischargeOral,
            DischargeNotSpecified,
            PainSex,
            PainAbd,
            PainTestes,
            PainUrination,
            PainRectal,
            Tenesmus,
            AnorectalBleeding,
            SoreThroat,
            SymptomsOther,
            Diagnosis,
            Treatment1,
            Treatment2,
            TreatmentOutcome,
            FollowUpVisit,
            TestOfCure,
            TestOfCure2,
            AbxUse2Weeks,
            Travel30D,
            Sex,
            SexWith,
            SexPartnersEthnicity30D,
            SexVagina,
            SexAnalReceptive,
            SexAnalInsertive,
            SexAnalNotSpecified,
            SexOralReceptive,
            SexOralInsertive,
            SexOralNotSpecified,
            OtherSTIsPresent,
            GenitalUlcerDisease,
            GenitalWarts,
            Chlamydia,
            MycoplasmaGenitalium,
            GenitalHerpes,
            HIV,
            LGV,
            SYPH,
            Trichomoniasis,
            OtherSTI,
            Gram,
            SpecimenQualityBeforeCulture,
            SpecimenQualityBeforeTesting,
            Retested,
            NaatNeisseriaGonorrhoea,
        };
    } // class DataFields
} // namespace CALNEVIO.CALTELIO
