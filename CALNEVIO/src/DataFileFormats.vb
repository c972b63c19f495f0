Namespace TorroTec
''' <summary>
''' Data file format identifiers. The string values, not the property names, are what get compared
''' and stored, so changing a value breaks existing matches. Some values contain spaces, such as
''' "DBASE III" and "CALNEVIO 4".
''' </summary>
Public Class DataFileFormats

    ''' <summary>
    ''' Each value is uppercase and fixed when the class is first used, and with no setter code can
    ''' only read these identifiers. The names do not always map mechanically to the values, so look
    ''' a value up here rather than deriving it from its property name.
    ''' </summary>
    Public Shared ReadOnly Property Access As String = "ACCESS"
    Public Shared ReadOnly Property ASCII As String = "ASCII"

    ''' <summary>
    ''' Underscores in these names appear as hyphens in the values, so CDC_HL7_ELR_V251 is matched
    ''' by "CDC-HL7-ELR-V251".
    ''' </summary>
    Public Shared ReadOnly Property CDC_HL7_AUR_V2 As String = "CDC-HL7-AUR-V2"
    Public Shared ReadOnly Property CDC_HL7_ELR_V251 As String = "CDC-HL7-ELR-V251"
    Public Shared ReadOnly Property CDC_HL7_ELR_V3 As String = "CDC-HL7-ELR-V3"
    Public Shared ReadOnly Property CDC_CDA_MDRO As String = "CDC-CDA-MDRO"

    ''' <summary>
    ''' DBASE and DBASE III are separate identifiers and must not be treated as one.
    ''' </summary>
    Public Shared ReadOnly Property dBASE As String = "DBASE"
    Public Shared ReadOnly Property dBASEIII As String = "DBASE III"
    Public Shared ReadOnly Property EARSS As String = "EARSS"
    Public Shared ReadOnly Property Excel As String = "EXCEL"
    Public Shared ReadOnly Property GFN As String = "GFN"
    ''' <summary>
    ''' "GLASS" is a prefix of GLASS_Fungi's value "GLASS-FUNGI", so only a whole-value comparison
    ''' keeps the two formats apart.
    ''' </summary>
    Public Shared ReadOnly Property GLASS As String = "GLASS"
    Public Shared ReadOnly Property CALSAZA As String = "CALSAZA"
    Public Shared ReadOnly Property Printer As String = "PRINTER"
    Public Shared ReadOnly Property SaTScan As String = "SATSCAN"
    Public Shared ReadOnly Property Screen As String = "SCREEN"
    Public Shared ReadOnly Property SQL2005 As String = "SQL2005"

    Public Shared ReadOnly Property TESSY_CSV As String = "TESSY-CSV"
    Public Shared ReadOnly Property TESSY_XML As String = "TESSY-XML"

    ''' <summary>
    ''' "TEXT" is also the value of FieldTypes.Text, so a bare string cannot tell the two apart. It
    ''' is also a prefix of "TEXT-PIPE" and "TEXT-CALNEVIO", so a prefix match on it would take all
    ''' three text formats.
    ''' </summary>
    Public Shared ReadOnly Property Text As String = "TEXT"
    Public Shared ReadOnly Property Text_Pipe As String = "TEXT-PIPE"
    Public Shared ReadOnly Property Text_CALNEVIO As String = "TEXT-CALNEVIO"
    Public Shared ReadOnly Property VECNA As String = "VECNA"
    ''' <summary>
    ''' "CALNEVIO" begins "CALNEVIO 4", "CALNEVIO-DENMARK" and "CALNEVIO-SQLITE", so these four need
    ''' a whole-value comparison to stay distinct.
    ''' </summary>
    Public Shared ReadOnly Property CALNEVIO As String = "CALNEVIO"
    Public Shared ReadOnly Property CALNEVIO4 As String = "CALNEVIO 4"
    Public Shared ReadOnly Property CALNEVIO_Denmark As String = "CALNEVIO-DENMARK"
    Public Shared ReadOnly Property XCELSIUS As String = "XCELSIUS"

    Public Shared ReadOnly Property AMRIS As String = "AMRIS"
    Public Shared ReadOnly Property CALNEVIO_SQLite As String = "CALNEVIO-SQLITE"
    Public Shared ReadOnly Property CALTELIO_Study As String = "CALTELIO-STUDY"
    Public Shared ReadOnly Property CAPTURA As String = "CAPTURA"
    Public Shared ReadOnly Property DalmeRix As String = "DALMERIX"
    Public Shared ReadOnly Property DHIS2 As String = "DHIS2"
    Public Shared ReadOnly Property EARSNetCAESAR As String = "EARSNET-CAESAR"
    ''' <summary>
    ''' The value "EARS-VET" has a hyphen that the name lacks, and it is distinct from EARSS.
    ''' </summary>
    Public Shared ReadOnly Property EARSVet As String = "EARS-VET"
    Public Shared ReadOnly Property Folder As String = "FOLDER"
    Public Shared ReadOnly Property GARRARIX As String = "GARRARIX"
    Public Shared ReadOnly Property GLASS_Fungi As String = "GLASS-FUNGI"
    Public Shared ReadOnly Property INFECT_AMR As String = "INFECT-AMR"
    Public Shared ReadOnly Property PAHO_ReLAVRA As String = "PAHO-RELAVRA"
    Public Shared ReadOnly Property PDF As String = "PDF"
    ''' <summary>
    ''' "SQLITE" appears inside "CALNEVIO-SQLITE", so a contains-style test on it would also match
    ''' that format.
    ''' </summary>
    Public Shared ReadOnly Property SQLite As String = "SQLITE"
    Public Shared ReadOnly Property TelviRen_Model_A As String = "TELVIREN-MODEL-A"
    Public Shared ReadOnly Property TelviRen_Model_B As String = "TELVIREN-MODEL-B"
    Public Shared ReadOnly Property WHO_IndividualStudy As String = "WHO-INDIVIDUAL-STUDY"
    Public Shared ReadOnly Property Word As String = "WORD"

End Class
End Namespace
