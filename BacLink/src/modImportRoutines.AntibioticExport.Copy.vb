' Maps each antibiotic result read from the import file onto a slot in the export result array,
' and diverts beta-lactamase, ESBL, inducible clindamycin and carbapenemase results into their own
' BacLink fields instead. GetAntibioticExportField handles one import index at a time. It
' identifies the drug either by its position in the fixed drug list or by the code in the record,
' builds a complete code with MakeDrugCodeComplete, and gets a slot from
' GetExportAntibioticNumber, which finds a matching code or appends a new slot up to a fixed
' limit. ParseNarmsAntibioticResults later reads a filled slot back. The module-level import and
' export arrays are shared state, so they must already exist and be filled before these routines
' index into them.
Imports System.Collections.Generic
Imports System.IO
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines

    'Make a Temp file to write out translation table information

  'collection of antibiotic result data read from the import file

  'collection of exported antibiotic result data

  'complete list of all antibiotics in the master dictionary

  'complete list of all antibiotic found in the master AND user defined dictionaries (note: if a drug is defined in both files, it is stored only once)




#Region "Import Antibiotic Code and date/value"


  ''' <summary>
  ''' Combine Drug code, and date/value
  ''' </summary>
  ''' <param name="l_ExportAntibioticNumber">returns number of antibiotic in export array</param>
  ''' <remarks></remarks>
  Private Sub GetAntibioticExportField(ByRef l_DrugCode As String, ByRef l_ExportAntibioticNumber As Int32, _
                                       ByVal I As Int32, drugGuideline As String)
    Dim i1 As Int32
    Dim l_CodeComplete As String = String.Empty
    Dim l_DrugName As String = String.Empty
    Dim l_ExistsFlag As Boolean
    Dim l_ESBLFlag As Boolean
    Dim l_InducibleClindamycinFlag As Boolean
    Dim l_CarbapenemaseFlag As Boolean
    Dim l_BETAResult As String = String.Empty
    Dim l_CarbapenemaseResult As String = String.Empty
    Dim l_ESBLResult As String = String.Empty
    Dim l_InducibleClindamycinResult As String = String.Empty
    Dim l_TempResult As String = String.Empty
    ' Starts empty and is then given one element. It is passed as both dictionary arguments
    ' whenever WhoMatching translates a special-test result rather than a drug code.
    Dim l_DummyDictionaryEntry(-1) As DictionaryInfoEntry
    'format the result value and date by user instructions.
    'check if this field has any content... code and value is sent back
    Dim l_VariableSequenceDrugIndex As Int32

    ReDim l_DummyDictionaryEntry(0)

    ' The ByRef outputs are reset first, so a result that is skipped hands back number 0 and an
    ' empty drug code to the caller.
    l_ExportAntibioticNumber = 0
    l_DrugCode = ""
    l_CodeComplete = ""

    With m_ImportAntibioticResults(I)
      ' A result counts only if it has a qualitative value, or a numeric value that is not a bare
      ' zero from method 0. For example, result "0" with method 0 and DiskZeroIsSixMM off is
      ' skipped, but the same result is kept when DiskZeroIsSixMM is on.
      If (Not String.IsNullOrWhiteSpace(.ResultTestQualResult)) _
      OrElse (Not String.IsNullOrWhiteSpace(.ResultTestResult) _
      AndAlso (.ResultTestMethod <> 0 OrElse .ResultTestResult.Trim() <> "0" OrElse g_BaclinkConfig.DiskZeroIsSixMM)) Then

        If g_BaclinkConfig.ImportFile.VariableSequence = False Then
          'fixed drug series, no drug codes assigned in the results.  Get the drug name and code based
          'on the position of the code in the file; and the position can be determined by the modulus of the current index
          'divided by the number of antibiotics exported (ExportNumberSetsImportAntibiotics)
          l_VariableSequenceDrugIndex = (I - 1) Mod UBound(g_ImportFileDrugs) + 1
          ' The four special codes write their result straight into the matching BacLink field,
          ' and only when that field number is positive. They never receive an export slot here.
          Select Case g_ImportFileDrugs(l_VariableSequenceDrugIndex).DrugCalnevioCode
            Case "BETA"
              l_BETAResult = .ResultTestResult
              If g_FieldNumber.BetaLactamase > 0 Then
                g_BacLinkFields(g_FieldNumber.BetaLactamase).ImportField.CurrentLocalValue = l_BETAResult
                g_BacLinkFields(g_FieldNumber.BetaLactamase).ImportField.CurrentCalnevioText = _
                  WhoMatching(l_BETAResult, l_DummyDictionaryEntry, l_DummyDictionaryEntry, "", g_FieldNumber.BetaLactamase, "", "", "", "", False, "", "", True)
              End If
            Case "ESBL"
              l_ESBLResult = .ResultTestResult
              If g_FieldNumber.ESBL > 0 Then
                g_BacLinkFields(g_FieldNumber.ESBL).ImportField.CurrentLocalValue = l_ESBLResult
                g_BacLinkFields(g_FieldNumber.ESBL).ImportField.CurrentCalnevioText = _
                  WhoMatching(l_ESBLResult, l_DummyDictionaryEntry, l_DummyDictionaryEntry, "", g_FieldNumber.ESBL, "", "", "", "", False, "", "", True)
              End If
            Case "INDUC_CLI"
              l_InducibleClindamycinResult = .ResultTestResult
              If g_FieldNumber.InducibleClindamycin > 0 Then
                g_BacLinkFields(g_FieldNumber.InducibleClindamycin).ImportField.CurrentLocalValue = l_InducibleClindamycinResult
                g_BacLinkFields(g_FieldNumber.InducibleClindamycin).ImportField.CurrentCalnevioText = _
                  WhoMatching(l_InducibleClindamycinResult, l_DummyDictionaryEntry, l_DummyDictionaryEntry, "", g_FieldNumber.InducibleClindamycin, "", "", "", "", False, "", "", True)
              End If
            Case "CARBAPENEM"
              l_CarbapenemaseResult = .ResultTestResult
              If g_FieldNumber.Carbapenemase > 0 Then
                g_BacLinkFields(g_FieldNumber.Carbapenemase).ImportField.CurrentLocalValue = l_CarbapenemaseResult
                g_BacLinkFields(g_FieldNumber.Carbapenemase).ImportField.CurrentCalnevioText = _
                  WhoMatching(l_CarbapenemaseResult, l_DummyDictionaryEntry, l_DummyDictionaryEntry, "", g_FieldNumber.Carbapenemase, "", "", "", "", False, "", "", True)
              End If
            Case Else
              ' A negative method value leaves the drug without an export slot.
              If Val(.ResultTestMethod) >= 0 Then
                ' l_DrugCode is cut to the first three characters of the configured code, while
                ' the complete code is built from the full code plus guideline, method and
                ' potency.
                l_DrugCode = Left(g_ImportFileDrugs(l_VariableSequenceDrugIndex).DrugCalnevioCode, 3)
                l_CodeComplete = MakeDrugCodeComplete(g_ImportFileDrugs(l_VariableSequenceDrugIndex).DrugCalnevioCode,
                                                      drugGuideline,
                                                      CInt(Val(.ResultTestMethod)),
                                                      g_ImportFileDrugs(l_VariableSequenceDrugIndex).DrugCalnevioPotency)
                ' Without a temp file, the export slot equals the drug's position, so the export
                ' array must line up with g_ImportFileDrugs. With a temp file, the slot is found
                ' or appended by complete code instead.
                If m_MakeTempFile = False Then
                  l_ExportAntibioticNumber = l_VariableSequenceDrugIndex
                Else
                  GetExportAntibioticNumber(l_CodeComplete, l_ExportAntibioticNumber)
                End If
              End If
          End Select

        Else 'variable drug series, drug codes read from the file

          ' The special tests are checked in order: beta-lactamase, ESBL, inducible clindamycin,
          ' carbapenemase. The first match wins, and a code matching none of them goes to
          ' dictionary translation.
          l_ExistsFlag = False
          l_ESBLFlag = False
          l_InducibleClindamycinFlag = False
          l_CarbapenemaseFlag = False

          For i1 = 0 To m_BETACODES.Length - 1
            ' Matching ignores case. Empty list entries are skipped so that a blank drug code in
            ' the file cannot match an unused list slot.
            If String.Equals(.ResultDrugCode, m_BETACODES(i1), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.IsNullOrEmpty(m_BETACODES(i1)) Then
              l_ExistsFlag = True
              Exit For
            End If
          Next

          If l_ExistsFlag Then
            l_BETAResult = .ResultTestResult
            If g_FieldNumber.BetaLactamase > 0 Then
              g_BacLinkFields(g_FieldNumber.BetaLactamase).ImportField.CurrentLocalValue = l_BETAResult
              g_BacLinkFields(g_FieldNumber.BetaLactamase).ImportField.CurrentCalnevioText = _
                WhoMatching(l_BETAResult, l_DummyDictionaryEntry, l_DummyDictionaryEntry, "", g_FieldNumber.BetaLactamase, "", "", "", "", False, "", "", True)
            End If
          Else
            ' ESBL, INDUC_CLI and CARBAPENEM are each recognised by their literal name before
            ' their configured code list is searched. Beta-lactamase relies on its list alone.
            If String.Equals(.ResultDrugCode, "ESBL", StringComparison.InvariantCultureIgnoreCase) Then
              l_ESBLFlag = True
            Else
              For i1 = 0 To m_ESBLCODES.Length - 1
                If String.Equals(.ResultDrugCode, m_ESBLCODES(i1), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.IsNullOrEmpty(m_ESBLCODES(i1)) Then
                  l_ESBLFlag = True
                  Exit For
                End If
              Next
            End If

            If l_ESBLFlag Then
              l_ESBLResult = .ResultTestResult
              If g_FieldNumber.ESBL > 0 Then
                g_BacLinkFields(g_FieldNumber.ESBL).ImportField.CurrentLocalValue = l_ESBLResult
                g_BacLinkFields(g_FieldNumber.ESBL).ImportField.CurrentCalnevioText = _
                  WhoMatching(l_ESBLResult, l_DummyDictionaryEntry, l_DummyDictionaryEntry, "", g_FieldNumber.ESBL, "", "", "", "", False, "", "", True)
              End If
            Else
              If String.Equals(.ResultDrugCode, "INDUC_CLI", StringComparison.InvariantCultureIgnoreCase) Then
                l_InducibleClindamycinFlag = True
              Else
                For i1 = 0 To m_InducibleClindamycinCodes.Length - 1
                  If String.Equals(.ResultDrugCode, m_InducibleClindamycinCodes(i1), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.IsNullOrEmpty(m_InducibleClindamycinCodes(i1)) Then
                    l_InducibleClindamycinFlag = True
                    Exit For
                  End If
                Next
              End If

              If l_InducibleClindamycinFlag Then
                l_InducibleClindamycinResult = .ResultTestResult
                If g_FieldNumber.InducibleClindamycin > 0 Then
                  g_BacLinkFields(g_FieldNumber.InducibleClindamycin).ImportField.CurrentLocalValue = l_InducibleClindamycinResult
                  g_BacLinkFields(g_FieldNumber.InducibleClindamycin).ImportField.CurrentCalnevioText = _
                    WhoMatching(l_InducibleClindamycinResult, l_DummyDictionaryEntry, l_DummyDictionaryEntry, "", g_FieldNumber.InducibleClindamycin, "", "", "", "", False, "", "", True)
                End If
              Else
                If String.Equals(.ResultDrugCode, "CARBAPENEM", StringComparison.InvariantCultureIgnoreCase) Then
                  l_CarbapenemaseFlag = True
                Else
                  For i1 = 0 To m_CarbapenemaseCodes.Length - 1
                    If String.Equals(.ResultDrugCode, m_CarbapenemaseCodes(i1), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.IsNullOrEmpty(m_CarbapenemaseCodes(i1)) Then
                      l_CarbapenemaseFlag = True
                      Exit For
                    End If
                  Next
                End If

                If l_CarbapenemaseFlag Then
                  l_CarbapenemaseResult = .ResultTestResult
                  If g_FieldNumber.Carbapenemase > 0 Then
                    g_BacLinkFields(g_FieldNumber.Carbapenemase).ImportField.CurrentLocalValue = l_CarbapenemaseResult
                    g_BacLinkFields(g_FieldNumber.Carbapenemase).ImportField.CurrentCalnevioText = _
                      WhoMatching(l_CarbapenemaseResult, l_DummyDictionaryEntry, l_DummyDictionaryEntry, "", g_FieldNumber.Carbapenemase, "", "", "", "", False, "", "", True)
                  End If
                Else
                  ' The file's drug code is translated through the user and master antibiotic
                  ' dictionaries, and the drug name comes back in l_DrugName. l_TempResult, passed
                  ' in empty, is then handed to MakeDrugCodeComplete in the potency position.
                  l_DrugCode = WhoMatching(.ResultDrugCode, m_AntibioticDictionaryEntries, m_MasterAntibioticDictionaryEntries, l_TempResult, 0, "ANTIBIOTIC", "", "", "", False, "", l_DrugName, True)
                  ' An untranslated code returns empty and is not exported.
                  If Not String.IsNullOrEmpty(l_DrugCode) Then
                    If Val(.ResultTestMethod) >= 0 Then
                      l_CodeComplete = MakeDrugCodeComplete(l_DrugCode, drugGuideline,
                                                            CInt(Val(.ResultTestMethod)),
                                                            l_TempResult)
                      GetExportAntibioticNumber(l_CodeComplete, l_ExportAntibioticNumber)
                    End If
                  End If
                End If
              End If
            End If
          End If
        End If
      End If
    End With

    ' Only GetExportAntibioticNumber yields -1, when the code is not found and the array is at its
    ' size limit. Any other number gets the method, complete code and drug name written into that
    ' slot.
    If l_ExportAntibioticNumber <> -1 Then
      m_ExportAntibioticResults(l_ExportAntibioticNumber).ResultTestMethod = m_ImportAntibioticResults(I).ResultTestMethod
      m_ExportAntibioticResults(l_ExportAntibioticNumber).ResultDrugCode = l_CodeComplete
      'Store the drug name in the antibiotic result structure to be used later on in Sentinel reporting
      m_ExportAntibioticResults(l_ExportAntibioticNumber).ResultDrugName = l_DrugName
    End If
  End Sub

  ''' <summary>
  ''' Splits a stored export result into the three NARMS values: plate configuration, equivalence
  ''' sign and numeric result.
  ''' </summary>
  Private Sub ParseNarmsAntibioticResults(ByVal l_DrugIndex As Integer, ByRef l_NarmsPlateCfg As String, ByRef l_NarmsEquiv As String, ByRef l_NarmsRslt As Single)

    'NARMS Codes ast.mic.stg
    'Stg:plate configuration
    'D = Disk Diffusion
    'M = MIC
    'E = eTest
    ' The stored code is the drug code, "_", the guideline letter and then the method letter, so
    ' "AMP_NM" gives "M".
    Select Case Mid(m_ExportAntibioticResults(l_DrugIndex).ResultDrugCode, InStr(m_ExportAntibioticResults(l_DrugIndex).ResultDrugCode, "_") + 2, 1)
      ' Only D, M and E are mapped. Any other letter leaves l_NarmsPlateCfg holding whatever the
      ' caller passed in. If the code has no underscore, InStr returns 0, so the second character
      ' of the code is read instead.
      Case "D"
        l_NarmsPlateCfg = "Disk"
      Case "M"
        l_NarmsPlateCfg = "MIC"
      Case "E"
        l_NarmsPlateCfg = "Etest"
    End Select
    ' The equivalence sign is set to ">" for every result.
    l_NarmsEquiv = ">"
    ' Val reads the leading numeric part of the result text. For example, "16" gives 16, and text
    ' that does not start with a number gives 0.
    l_NarmsRslt = CSng(Val(m_ExportAntibioticResults(l_DrugIndex).ResultTestResult))

  End Sub

  ''' <summary>
  ''' Returns the index of the export slot whose ResultDrugCode equals the complete code, appending
  ''' a new slot if none matches.
  ''' </summary>
  Private Sub GetExportAntibioticNumber(ByVal l_DrugCodeComplete As String, ByRef l_ExportAntibioticNumber As Integer)
    Dim I As Int32
    ' -1 is the "no slot" value that GetAntibioticExportField tests before writing.
    l_ExportAntibioticNumber = -1
    For I = 0 To m_ExportAntibioticResults.Length - 1
      If l_DrugCodeComplete = m_ExportAntibioticResults(I).ResultDrugCode Then
        l_ExportAntibioticNumber = I
        Exit For
      End If
    Next

    'see if we need to add to the export array
    If l_ExportAntibioticNumber = -1 Then
      ' The array grows one element at a time up to highest index 105, which is 106 slots. When it
      ' is already that size, the result stays -1 and the drug is dropped.
      If UBound(m_ExportAntibioticResults) < 105 Then
        ReDim Preserve m_ExportAntibioticResults(UBound(m_ExportAntibioticResults) + 1)
        ' The new slot's drug code is still blank at this point. It is filled by the caller, so a
        ' later search for the same complete code finds this slot instead of adding another.
        l_ExportAntibioticNumber = m_ExportAntibioticResults.Length - 1
      End If
    End If

  End Sub

#End Region

End Module
End Namespace
