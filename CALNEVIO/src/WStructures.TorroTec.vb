Namespace TorroTec
Public Structure DictionaryInfo
    Dim DictListType As String 'one of modDef.g_DictListType constants (upper case)
    Dim DictFileInfo As FileName
    Dim DictFileFormat As String
    Dim DictFieldName As String
    Dim DictFieldNumber As Integer
    Dim DictFieldNameCalnevioCode As String
    Dim DictFieldNameDescription As String
    Dim DictFileName As String
    Dim DictFilePath As String
    Dim DictFileNameBase As String
    Dim DictVersion As String
    Dim DictFieldDelimiter As Char
    Dim DictNumFields As Integer
    Dim DictFieldNameLocalCode As String
    Dim DictFieldNameCalnevioCodeMaxLength As Integer
    'column numbers in the dictionary file (0 = not present)
    Dim DictFieldNumCalnevioCode As Integer
    Dim DictFieldNumDescription As Integer
    Dim DictFieldNumLocalCode As Integer
    Dim DictFieldNumCalnevioSpecimenTypeNumber As Integer
    Dim DictFieldNumCalnevioOrganismFlag As Integer
    Dim DictFieldNumCalnevioLocationType As Integer
    Dim DictFieldNumCalnevioInstitutionCode As Integer
    Dim DictFieldNumCalnevioDepartmentCode As Integer
    Dim DictFieldNumNhsnLocationCode As Integer
    Dim DictFieldNumNhsnLocationSave As Integer
End Structure

Public Structure DataField
    Dim dbName As String
    Dim Description As String
    Dim dbLength As Integer
    Dim dbType As String
    Dim dbScale As Integer
    'one of modDef.g_ReferTableTypeX values
    Dim Category As String
    'Datafield categories
    Dim Human As Boolean        'could be used as selected bacode table
    Dim Animal As Boolean   'W6
    Dim Food As Boolean
    Dim Feed As Boolean
    Dim Plant As Boolean
    Dim Environment As Boolean
    ''' <summary>
    ''' CodeList is itself a structure, so it is copied along with the DataField rather than shared.
    ''' </summary>
    Dim CodeList As DictionaryInfo
    Dim CodeDictionary As DictionaryInfo
    Dim IsolateListing As Boolean
End Structure

''' <summary>
''' Copying a Criteria copies the AntibioticNumbers array reference, not its items, so both copies
''' share one array.
''' </summary>
Public Structure Criteria
    ' Stores values for Display and Edit Criteria
    Dim CriteriaFoundInFile As Boolean
    Dim VariableFieldNumber As Integer
    Dim DisplayText As String
    Dim DisplayTextEnglish As String
    Dim ExcludeIsolate As Boolean
    Dim TextValues As String
    ''' <summary>
    ''' An unset Date holds 1 January 0001, which can pass as a real bound in range tests.
    ''' </summary>
    Dim StartDate As Date
    Dim EndDate As Date
    Dim StartAge As String
    Dim EndAge As String
    Dim StartTextRange As String
    Dim EndTextRange As String
    Dim AntibioticNumber As Integer 'Never used, StartTextRange used instead
    ''' <summary>
    ''' Nothing until sized with ReDim; check before reading its length.
    ''' </summary>
    Dim AntibioticNumbers() As Integer 'Holds antibiotics for negative, not necesary (this variable has doble function)
    Dim AntibioticComparisonType As Integer
    ''' <summary>
    ''' Single cannot hold most decimal fractions exactly, so an equality test against a typed value
    ''' such as 0.1 can fail.
    ''' </summary>
    Dim AntibioticComparisonValue As Single
    'TextValues split up once for matching: plain values and wildcard patterns (Nothing until built)
    Dim FieldName As String
    Dim TextValueLookup As HashSet(Of String)
    Dim TextValueLookupPatterns As List(Of System.Text.RegularExpressions.Regex)
End Structure
End Namespace
