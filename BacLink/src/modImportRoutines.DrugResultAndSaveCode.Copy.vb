Imports System.IO
Imports System.Text
Imports BacLink.MainModule
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines

#Region "Private Functions"

    'This function takes a string containing the raw drug result value and returns the equivalent numeric value (single) and the corresponding input value for databases
    Private Function GetDrugResultValue(ByRef DrugResultString As String, ByRef TheTestMethod As Integer) As Single

        Dim ResultStringFirstChar As String, MICModifier As String
        Dim StringToProcess As String, ResultMIC1 As Single, ResultMIC2 As Single
        Dim thePotencyDictionaryEntries As TorroTec.DictionaryInfoEntry() = {}

        'Choice between MIC and QUAL/DISK (concentration dilution/concentration, and diameter in mm, resp.)
        ' - MIC is a dilution factor
        ' - QUAL/DISK is a concentration (ug/ml)
        'Returns:
        ' - DrugResultString containing i) value in final dilutions for MIC, ii) diameter in mm for QUAL/DISK
        ' - TestMethod
        ' - MICModifier
        ' - GetDrugTestResult
        'Convert string to uppercase
        DrugResultString = UCase(Trim(DrugResultString))
        'Replace comma decimal separator (used in Europe) by a period (used in N. America)
        DrugResultString = DrugResultString.Replace(",", ".")
        'Replace unicode (UTF-8) characters for <= and >= (if input file is Unicode, UTF-8)
        DrugResultString = DrugResultString.Replace("=<", "<=")
        DrugResultString = DrugResultString.Replace("=>", ">=")
        DrugResultString = DrugResultString.Replace(Chr(242), ">=") ' Windows Western (CP1252) encoding
        DrugResultString = DrugResultString.Replace(Chr(243), "<=") ' Windows Western (CP1252) encoding
        DrugResultString = DrugResultString.Replace(Chr(242), ">=") ' Unicode (UTF-8) encoding
        DrugResultString = DrugResultString.Replace(Chr(243), "<=") ' Unicode (UTF-8) encoding
        'Replace chars(129,133) for <= and chars(129,134) for >= (if input file is Unicode, UTF-16)
        DrugResultString = DrugResultString.Replace(Chr(129) & Chr(133), ">=")
        DrugResultString = DrugResultString.Replace(Chr(129) & Chr(134), "<=")
        DrugResultString = DrugResultString.Replace("≤", "<=")					 'Fix special character error coming from Viper LIS
        DrugResultString = DrugResultString.Replace("≥", ">=")					 'Fix special character error coming from Viper LIS
        'Laboratory-specific corrections (exports from PABAU software)
        If (g_BaclinkConfig.CountryCode = "USA" AndAlso _
            g_BaclinkConfig.LaboratoryCode = "NAR") Then
            ' This must run before the next line. Replacing "<" also turns an existing "<=" into
            ' "<==", which the next line changes back. For this laboratory a plain "<" is
            ' therefore read as "<=" and is never halved below.
            DrugResultString = DrugResultString.Replace("<", "<=")
            DrugResultString = DrugResultString.Replace("<==", "<=") 'Fix special character error coming from Pabau LIS
        End If
        'Fix "high MICs"
        '>500ug/ml (to >1000 or lower)
        '500   = >500 ug/ml
        '501   = >1000 ug/ml
        '>1000ug/ml (to >1000 or lower)
        '1000  = >1000 ug/ml
        '1001  = >2000 ug/ml
        If DrugResultString = "501" Then DrugResultString = ">500"
        If DrugResultString = "1001" Then DrugResultString = ">1000"
        ' All the symbol replacements above must run before this line. A result starting with "≤"
        ' or a code-page symbol would otherwise fall into Case Else and be cleared.
        ResultStringFirstChar = Left(DrugResultString, 1) 'Find the first character of the result field
        Select Case ResultStringFirstChar
            '---First check if result is text only ("I"=intermediate, "R"=resistant, "S"=susceptible,...
            Case ""
                DrugResultString = ""
                GetDrugResultValue = 0
            Case "R"
                DrugResultString = "R"
                GetDrugResultValue = -3
            Case "I"
                DrugResultString = "I"
                GetDrugResultValue = -2
            Case "S"
                DrugResultString = "S"
                GetDrugResultValue = -1
            Case "0" To "9", ".", "<", ">", "="
                '---Text to analyze (not text messages, MIC values and/or disk sizes
                Select Case TheTestMethod 'If text to analyze is a value, then check if test method is DISK
                    Case 0 'TestMethod = DISK
                        ' For BLZ a zone of "1" goes through the same zero handling as "0".
                        If UCase(g_BaclinkConfig.CountryCode) = "BLZ" AndAlso DrugResultString = "1" Then DrugResultString = "0"
                        ' A zone of 0 is either stored as 6 (9 under NEOSENSITAB-DK), so it passes
                        ' the range check below, or blanked.
                        If DrugResultString = "0" Then 'There is a bug that appears on some import files (does not seem to happen anymore)
                            If g_BaclinkConfig.DiskZeroIsSixMM Then
                                If Not g_BaclinkConfig.ImportFile.TestGuidelines = "NEOSENSITAB-DK" Then
                                    DrugResultString = "6"
                                Else
                                    DrugResultString = "9"
                                End If
                            Else
                                DrugResultString = ""
                            End If
                        End If
                        GetDrugResultValue = Val(DrugResultString)
                        ' Val stops at the first non-numeric character, so a zone with a modifier
                        ' such as ">=20" reads as 0. Like any value outside 6 to 80 mm, it is
                        ' dropped. The stored string is rounded to whole millimetres, but the
                        ' returned value keeps any fraction.
                        If GetDrugResultValue >= 6 AndAlso GetDrugResultValue <= 80 Then
                            DrugResultString = CType(GetDrugResultValue, Int32).ToString
                            GetDrugResultValue = GetDrugResultValue 'Change GetDrugResultValue to return diameter in mm
                        Else
                            DrugResultString = ""
                            GetDrugResultValue = 0
                        End If
                    Case 1, 2 'TestMethod = MIC or MIC_ETEST
                        '---Find out if there's a < or > in the first or second char
                        StringToProcess = Mid(DrugResultString, 2, 1)
                        Select Case ResultStringFirstChar
                            '---Get the modifier and get the MiC value
                            Case "<"
                                Select Case StringToProcess
                                    Case "="
                                        StringToProcess = Mid(DrugResultString, 3)
                                        ResultMIC1 = Val(StringToProcess)
                                        ResultMIC2 = Val(StringToProcess)
                                    Case Else
                                        StringToProcess = Mid(DrugResultString, 2)
                                        ' A strict "<" is stored as one dilution lower with "<=".
                                        ' For example, "<0.5" becomes "<=0.25" and the function
                                        ' returns 0.25.
                                        ResultMIC1 = Val(StringToProcess) / 2
                                        ResultMIC2 = Val(StringToProcess) / 2
                                End Select
                                MICModifier = "<="
                            Case ">"
                                Select Case StringToProcess
                                    Case "="
                                        StringToProcess = Mid(DrugResultString, 3)
                                        ResultMIC1 = Val(StringToProcess)
                                        ' ">=8" gives ResultMIC1 8 and ResultMIC2 4. The stored
                                        ' string becomes ">4" and the function returns 8.
                                        ResultMIC2 = Val(StringToProcess) / 2
                                    Case Else
                                        StringToProcess = Mid(DrugResultString, 2)
                                        ' ">8" gives ResultMIC1 16 and ResultMIC2 8. The stored
                                        ' string stays ">8" and the function returns 16. The
                                        ' stored string always shows ResultMIC2, while the
                                        ' function returns ResultMIC1.
                                        ResultMIC1 = Val(StringToProcess) * 2
                                        ResultMIC2 = Val(StringToProcess)
                                End Select
                                MICModifier = ">"
                            Case "="
                                StringToProcess = Mid(DrugResultString, 2)
                                ResultMIC2 = Val(StringToProcess)
                                MICModifier = ""
                                ResultMIC1 = ResultMIC2
                            Case Else
                                StringToProcess = DrugResultString
                                ResultMIC2 = Val(StringToProcess)
                                MICModifier = ""
                                ResultMIC1 = ResultMIC2
                        End Select
                        '---Apply edge correction in case of values ending with 0.5 or 0.1 for results > 4 ug/ml
                        If MICModifier = "" AndAlso ResultMIC2 >= 4 AndAlso (Right(DrugResultString, 2) = ".1" OrElse Right(DrugResultString, 2) = ".5") Then
                            ResultMIC2 = CType(ResultMIC2, Int32)
                            MICModifier = ">"
                        End If
                        DrugResultString = MICModifier & Trim(ResultMIC2.ToInvariant)
                        '---Verify that the input MIC result value is one of the possible DrugResult for that drug
                        If TheTestMethod = 2 Then 'NOTE to keep (juste in case it might be used in the future): potency filter applied when the dictionary is created
                            Select Case Val(StringToProcess)
                                'Accept low potency E-test disks
                                Case 0.001, 0.002, 0.003, 0.004, 0.006, 0.008, 0.012, 0.016, 0.023, 0.032
                                Case 0.047, 0.064, 0.094, 0.125, 0.19, 0.25, 0.38, 0.5, 0.75, 1.0
                                Case 1.5, 2, 3, 4, 6, 8, 12, 16, 24, 32
                                Case 48.0, 64.0, 96.0, 128.0, 192.0, 256.0, 384.0, 512.0, 768.0, 1024.0
                                Case 2048.0
                            End Select
                        End If
                        ' The range check is on ResultMIC2 only, so ">2048" passes and returns
                        ' 4096. A zero or non-numeric value, such as a lone "<", has a Val of 0
                        ' and is cleared here.
                        If ResultMIC2 > 0 AndAlso ResultMIC2 <= 2048 Then
                            GetDrugResultValue = ResultMIC1 'Return the MIC value
                        Else
                            DrugResultString = ""
                            GetDrugResultValue = 0
                        End If
                    ' With an unknown method, even numeric text is cleared.
                    Case Else 'TestMethod is unknown
                        DrugResultString = String.Empty
                        GetDrugResultValue = 0
                End Select
            Case Else
                'Try to match the text with the CALNEVIO potency dictionary
                WhoMatching(DrugResultString, thePotencyDictionaryEntries, thePotencyDictionaryEntries, "", 0, "ANTIBIOTIC RESULT", "", "", "", False, "", "", True)
                DrugResultString = String.Empty
                GetDrugResultValue = 0
        End Select

    End Function

#End Region

#Region "Friend Subroutines"

    Public Sub SaveCodeToDictionary(ByRef TheDictionary As DictionaryInfo, ByRef TheDictionaryEntry As DictionaryInfoEntry)
        ' An entry without a local code is never written.
        If String.IsNullOrEmpty(TheDictionaryEntry.DictLocalCode) Then Exit Sub
        Dim StringToSave As String
        Dim listToSave As New List(Of String)
        With TheDictionary
            ' One column is written per position from 1 to DictNumFields. A position that no field
            ' claims gets an empty value, which keeps later columns aligned. If two field numbers
            ' are equal, only the first matching case receives its value.
            For curDictFieldIndex As Integer = 1 To .DictNumFields
                Select Case curDictFieldIndex
                    Case .DictFieldNumLocalCode
                        listToSave.Add(TheDictionaryEntry.DictLocalCode)
                    Case .DictFieldNumDescription
                        listToSave.Add(TheDictionaryEntry.DictFullText)
                    Case .DictFieldNumCalnevioCode
                        If .DictFieldName <> "ANTIBIOTIC" Then
                            listToSave.Add(TheDictionaryEntry.DictCalnevioCode)
                        Else
                            'CALNEVIO Code for antibiotics can have a potency (Ex: "AMC_30")
                            listToSave.Add(TheDictionaryEntry.DictCalnevioCode & TheDictionaryEntry.DictCalnevioDiskPotency)
                        End If
                    Case .DictFieldNumCalnevioInstitutionCode
                        listToSave.Add(TheDictionaryEntry.DictCalnevioInstitutionCode)
                    Case .DictFieldNumCalnevioDepartmentCode
                        listToSave.Add(TheDictionaryEntry.DictCalnevioDepartmentCode)
                    Case .DictFieldNumCalnevioLocationType
                        listToSave.Add(TheDictionaryEntry.DictCalnevioLocationType)
                    Case .DictFieldNumCalnevioSpecimenTypeNumber
                        listToSave.Add(TheDictionaryEntry.DictCalnevioSpecimenNumber)
                    Case .DictFieldNumCalnevioOrganismFlag
                        listToSave.Add(TheDictionaryEntry.DictCalnevioOrganismFlags)
                    Case Else
                        listToSave.Add(String.Empty)
                        'NOTE: This case is probably reached because there is an LIS field defined by the user which does not correspond to any of the 'standard' fields.
                        'Should not happen too often... only in case there's a new field defined (typically a CALNEVIO field related to NARMS project). Keep it the way it is, don't write anything.
                End Select
            Next curDictFieldIndex
            StringToSave = listToSave.ToLine(.DictFieldDelimiter, False)
            'Write to the dictionary file
            Using sw As New StreamWriter(.DictFilePath & .DictFileName, True, Encoding.GetEncoding(g_BaclinkConfig.DictionaryFileCodePage))
                sw.WriteLine(StringToSave)
            End Using
        End With
    End Sub

    Public Sub UpdateWardDictionary(ByRef TheDictionary As DictionaryInfo, ByRef TheDictionaryEntries As DictionaryInfoEntry())

        'Define error handler
        On Error GoTo UpdateWardDictionary_Error

        Dim I As Integer
        Dim wardDictionaryFieldDelimiter As String, wardDictionaryFullPathName As String
        Dim curEntries() As String
        Dim newEntries() As String

        wardDictionaryFullPathName = TheDictionary.DictFilePath & TheDictionary.DictFileName

        With TheDictionary
            'Check if file exists to prevent code from stopping
            If Not FileExists(.DictFilePath, .DictFileName, False, True) Then Exit Sub
            'Read the ward dictionary
            ReDim curEntries(0)
            ReDim newEntries(0)
            wardDictionaryFieldDelimiter = vbTab
            'Create/update the ward dictionary
            Using sw As New StreamWriter(wardDictionaryFullPathName, False, Encoding.GetEncoding(g_BaclinkConfig.DictionaryFileCodePage))
                sw.WriteLine("Local Location Code" & wardDictionaryFieldDelimiter &
                             "Local Location Name" & wardDictionaryFieldDelimiter &
                             "CALNEVIO Location Code" & wardDictionaryFieldDelimiter &
                             "CALNEVIO Institution Code" & wardDictionaryFieldDelimiter &
                             "CALNEVIO Department Code" & wardDictionaryFieldDelimiter &
                             "CALNEVIO Location Type")
                ' Element 0 is never written. An array whose upper bound is below 1 produces a
                ' file with only the header.
                For I = 1 To UBound(TheDictionaryEntries)
                    With TheDictionaryEntries(I)
                        ' A blank institution is filled with the laboratory code. The value is
                        ' written back into the caller's array entry, not just into the file.
                        If .DictCalnevioInstitutionCode = "" Then .DictCalnevioInstitutionCode = modDatabaseRoutines.SmartLowerCase(g_BaclinkConfig.LaboratoryCode)
                        sw.Write(.DictLocalCode.Quote(wardDictionaryFieldDelimiter, False) & wardDictionaryFieldDelimiter &
                                 .DictFullText.Quote(wardDictionaryFieldDelimiter, False) & wardDictionaryFieldDelimiter)
                        sw.Write(.DictCalnevioCode.Quote(wardDictionaryFieldDelimiter, False) & wardDictionaryFieldDelimiter &
                                 .DictCalnevioInstitutionCode.Quote(wardDictionaryFieldDelimiter, False) & wardDictionaryFieldDelimiter)
                        sw.WriteLine(.DictCalnevioDepartmentCode.Quote(wardDictionaryFieldDelimiter, False) & wardDictionaryFieldDelimiter &
                                     .DictCalnevioLocationType.Quote(wardDictionaryFieldDelimiter, False))
                    End With
                Next I
            End Using
            g_BaclinkConfig.LocationDictionary.DictNumFields = 7
        End With

        'Exit subroutine before reaching error code
        Exit Sub

        'Error handler
UpdateWardDictionary_Error:
        ' Any error is reported and the sub exits. Because the file was truncated when it was
        ' opened, a failure while writing can leave only the rows written so far.
        SystemErrorHandler(Err.Number, Err.Description, "UpdateWardDictionary", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

#End Region

#Region "Nested Classes/Delegates"

    Public Delegate Sub ConversionInitialIsolateDisplayEventHandler(rowCount As Long, sampleDataTable As DataTable, antibioticsTable As DataTable)
    Public Delegate Sub ConversionMessageEventHandler(message As String)
    Public Delegate Sub ConversionProgressUpdateEventHandler(percentCompleted As Integer)
    Public Delegate Sub ConversionRowCountUpdateEventHandler(rowCount As Long)
    Public Delegate Sub ConversionShowWaitCursorEventHandler()
    Public Delegate Sub NewCodeEventHandler(variableName As String, localCode As String, specNum As String, patientID As String)
    Public Delegate Sub ShowConversionProgressFormEventEventHandler()

    Private Structure Type_AntibioticResults
        Public ResultDrugCode As String
        Public ResultDrugName As String
        Public ResultDrugPotency As String
        Public ResultTestResult As String
        Public ResultTestQualResult As String
        Public ResultMicModifier As String
        Public ResultTestMethod As String
    End Structure
#End Region

End Module
End Namespace
