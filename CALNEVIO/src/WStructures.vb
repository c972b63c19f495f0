Namespace CALNEVIO
''' <summary>
''' Structures are value types: assigning or passing one ByVal copies every field, so editing a copy
''' taken from an array leaves the array element unchanged.
''' </summary>
Structure Language
    Dim Enabled As Boolean
    Dim Messages As String
    Dim MessagesNumber As Integer
    Dim Specimens As String
    Dim SpecimensNumber As Integer
    Dim Antibiotics As String
    Dim AntibioticsNumber As Integer
    Dim Fields As String
    Dim FieldsNumber As Integer
    Dim Country As String
    Dim CountryNumber As Integer
    Dim Organisms As String
    Dim OrganismsNumber As Integer
    Dim ExpertRules As String
    Dim ExpertRulesNumber As Integer
End Structure

Structure FontInfo
    Dim TheFontName As String
    Dim TheFontSize As Integer
    Dim TheFontUnderline As Boolean
    Dim TheFontBold As Boolean
    Dim TheFontItalic As Boolean
    Dim TheFontCharSet As Integer
End Structure

''' <summary>
''' String fields start as Nothing, not an empty string, until assigned.
''' </summary>
Structure CodeText
    Dim Code As String
    Dim Text As String
    Dim TextDisplay As String

End Structure

Structure Organism
    Dim Code As String
    Dim name As String
    Dim GenusCode As String
    Dim GenusName As String
    Dim TypeValue As Integer
    Dim TypeString As String
    Dim Group As String 'Group (Dictionary column 5)
    Dim SnomedCode As String
    Dim SnomedText As String
End Structure

''' <summary>
''' Drug has many fields, so each assignment or ByVal pass copies all of them.
''' </summary>
Structure Drug
    Dim DrugCode As String
    Dim DrugCodeCalnevio4 As String 'for sorting purposes is last 2 characters of DrugCode
    '19 codes have the first char <> A (not taking ''), like ETEST00001, ETQB00363 or PBTQUN, ETPIKA00051
    Dim DrugCodeDisplay As String 'double '' removed if any
    Dim DrugNameEnglish As String
    Dim DrugName As String
    Dim DrugCodeComplete As String
    Dim DrugCodeCompleteDisplay As String 'double '' removed if any
    Dim DrugNameComplete As String
    Dim DrugNameCompleteEnglish As String
    Dim DrugClass As String
    Dim DrugSubClass As String
    Dim DrugProfileLetter As String
    Dim DrugProfileClass As String
    Dim DrugGuideline As String
    Dim TestMethod As Integer
    'DiskPotency is:
    '1. A string in case of single potency disk: XXyyy, where XX - drug code (SX, C3), yyy - potency as in disk of comparison drug.
    '                                             Examples: 1ug (CZ, MD), 10ug (RP), 2U (OX), 5S (NC), 100U (P, OT), 1.25/23.75 (SXT).
    '               in case of several disks same potencies used for the same drug (CX, CD, AMC): always "30". !!! If to show potency value for drug in several disks in database, show disk with potency 30.
    '2. A composite string including all codes and potencies of disks when drug is in several disks with different potencies            
    Dim DiskPotency As String
    Dim LowBreakpointDefault As Single
    Dim HighBreakpointDefault As Single
    Dim OldNcclsNumber As Integer 'MDR-TB   !Not needed if OldNcclsCode is code (e.g. KM, INH)
    Dim WhoListPosition As Integer
    Dim ProxyDrugNumbers As String
    Dim ProxyTestMethods As String
    Dim CLSIOrder As String
    'Generated from secondary drug file
    Dim Human As Boolean
    Dim Veterinary As Boolean
    Dim AnimalGrowthPromoter As Boolean
    Dim WhoImportance As String
    '2.0.13 see similar in Organism structure
    Dim LoincComponent As String
    Dim LoincGeneral As String
    Dim LoincDisk As String
    Dim LoincMIC As String
    Dim LoincEtest As String
End Structure

Structure Specimen
    Dim SpecimenCode As String
    Dim SpecimenName As String
    Dim SpecimenCodeEnglish As String
    Dim SpecimenNameEnglish As String
    Dim SpecimenTypeNumber As String
    Dim ShortList As Boolean
    'SPECIMEN CATEGORY
    Dim Human As Boolean
    Dim Animal As Boolean
    Dim Food As Boolean
    Dim AnimalFeed As Boolean
    Dim Plant As Boolean
    Dim Environment As Boolean
End Structure

''' <summary>
''' Each array is Nothing until sized, and copying this structure shares the arrays instead of
''' duplicating them.
''' </summary>
Structure DrugClassResistanceCounts
    Dim CarbapenemStatistics() As Integer
    Dim ThirdGenerationCephalosporinStatistics() As Integer
    Dim FluoroquinoloneStatistics() As Integer
    Dim TetracyclineStatistics() As Integer
End Structure
End Namespace
