' Builds one fixed-width export record for a sample by joining four section strings, each made
' from fields passed to the inherited ClampString with a set width and pad character. Callers fill
' each section through its setters or properties. Values are stored raw and are only formatted,
' hashed or recoded when a getter or ToString runs. The shared hashing flags and facility override
' are read at that moment, so they act on every sample written afterwards. GetKey joins raw,
' unhashed values from three sections into a lookup string, and a shared overload builds the same
' string from loose values.
Imports System.Text
Imports CALNEVIO.CALSAZA.Library

Namespace CALNEVIO.CALSAZA.Components
Public Class Sample

    ''' <summary>
    ''' Run settings of the export: whether patient ID and specimen number are written hashed, and a
    ''' facility code that replaces every sample's own (-1: keep the sample's).
    ''' </summary>
    Public Shared Property HashPatientID As Boolean = True
    ''' <summary>
    ''' Being Shared, these settings are common to every Sample and are read on each getter call
    ''' rather than stored per record, so changing one between two ToString calls affects only the
    ''' later output.
    ''' </summary>
    Public Shared Property HashSpecimenNumber As Boolean = True
    ''' <summary>
    ''' Compared with -1 in the FacilityCode getter. Any other value, 0 included, replaces each
    ''' sample's code in the written field, but GetKey still uses the sample's own code.
    ''' </summary>
    Public Shared Property FacilityCodeOverride As Integer = -1

    ''' <summary>
    ''' Each section is created with the Sample, so a new Sample can be written at once; unset
    ''' fields then come out as their defaults, such as 0 or a formatted Date.MinValue.
    ''' </summary>
    Property BasicPatientData As BasicPatientDataSection = New BasicPatientDataSection
    Property SpecimenData As SpecimenDataSection = New SpecimenDataSection
    Property BacterialTestData As BacterialTestDataSection = New BacterialTestDataSection
    Property OtherData As OtherDataSection = New OtherDataSection


    ''' <summary>
    ''' The written order here (patient, specimen, bacterial tests, other) differs from the key
    ''' order. When every field fills its declared width, the record is 481 + 33 + 4035 + 131 = 4680
    ''' characters.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As New StringBuilder

        With s
            ' StringBuilder.Append(Object) calls the section's ToString, so all formatting,
            ' hashing and recoding for the record happens during these four calls.
            .Append(BasicPatientData)
            .Append(SpecimenData)
            .Append(BacterialTestData)
            .Append(OtherData)
        End With

        Return s.ToString
    End Function

    '----------------------------------------------------------------------

    Public Function GetKey() As String
        ' Uses each section's own key, built from stored raw values, so hashing and the facility
        ' override never enter the key.
        Return FormatKey(BasicPatientData.GetKey, SpecimenData.GetKey, OtherData.GetKey)
    End Function

    ''' <summary>
    ''' Lets a caller build the same key from loose values before any Sample exists, for instance to
    ''' match incoming data against samples already read. This layout must stay identical to the
    ''' instance GetKey for such lookups to hit.
    ''' </summary>
    Public Shared Function GetKey(ByVal facilityCode As Long, ByVal patientID As String, ByVal specimenCollectionDate As Date, ByVal specimenSource As Long, ByVal specimenID As String) As String
        Return FormatKey(BasicPatientDataSection.GetKey(facilityCode, patientID), _
                         SpecimenDataSection.GetKey(specimenCollectionDate, specimenSource), _
                         OtherDataSection.GetKey(specimenID))
    End Function

    ''' <summary>
    ''' Parts are joined with no separator: facility 12, patient "AB", source 5 and specimen "X"
    ''' give "12AB" + formatted collection date + "5" + "X". Because nothing marks where one part
    ''' ends, distinct inputs whose texts concatenate alike give the same key.
    ''' </summary>
    Private Shared Function FormatKey(ByVal basicPatientDataKey As String, ByVal specimenDataKey As String, ByVal otherDataKey As String) As String
        Return String.Format("{0}{1}{2}", basicPatientDataKey, specimenDataKey, otherDataKey)
    End Function

    '----------------------------------------------------------------------

    Public Class OtherDataSection
        Inherits SectionTemplate


        ''' <summary>
        ''' Widths add up to 131 characters. The blanks fill positions the layout leaves unused, so
        ''' changing any width shifts every later field.
        ''' </summary>
        Private Class FieldLengths
            Public Const Blank1 As Integer = 24
            Public Const SpecimenID As Integer = 30
            Public Const Blank2 As Integer = 1
            Public Const CountryCode As Integer = 3
            Public Const Blank3 As Integer = 19
            Public Const VersionID As Integer = 4
            Public Const Blank4 As Integer = 50
        End Class

        '-----------------------------------------------------

        Private m_SpecimenID As String = String.Empty

        Private m_CountryCode As String = String.Empty
        Private m_VersionID As String = String.Empty

        Public ReadOnly Property Blank1 As String
            Get
                Return ClampString(String.Empty, FieldLengths.Blank1, " "c)
            End Get
        End Property

        Public Property SpecimenID As String
            Get
                ' When HashSpecimenNumber is set, the stored ID is hashed to the field width on
                ' every read; the stored value itself stays unhashed for GetKey.
                Dim hashedValue As String = If(HashSpecimenNumber, CALSAZA_Hasher.HashString(m_SpecimenID, FieldLengths.SpecimenID, " "c, False, True), m_SpecimenID)
                Return ClampString(hashedValue, FieldLengths.SpecimenID, " "c)
            End Get
            Set(ByVal value As String)
                m_SpecimenID = value
            End Set
        End Property

        Public ReadOnly Property Blank2 As String
            Get
                Return ClampString(String.Empty, FieldLengths.Blank2, " "c)
            End Get
        End Property

        Public Property CountryCode As String
            Get
                Return ClampString(m_CountryCode, FieldLengths.CountryCode, " "c)
            End Get
            Set(ByVal value As String)
                m_CountryCode = value
            End Set
        End Property

        Public ReadOnly Property Blank3 As String
            Get
                Return ClampString(String.Empty, FieldLengths.Blank3, " "c)
            End Get
        End Property

        Public Property VersionID As String
            Get
                Return ClampString(m_VersionID, FieldLengths.VersionID, " "c)
            End Get
            Set(ByVal value As String)
                m_VersionID = value
            End Set
        End Property

        Public ReadOnly Property Blank4 As String
            Get
                Return ClampString(String.Empty, FieldLengths.Blank4, " "c)
            End Get
        End Property

        '----------------------------------------------------------------------


        Public Overrides Function ToString() As String
            Dim s As New StringBuilder

            With s
                ' Each getter applies its own width and padding, so this string is the fields back
                ' to back with no separators.
                .Append(Blank1)
                .Append(SpecimenID)
                .Append(Blank2)
                .Append(CountryCode)
                .Append(Blank3)
                .Append(VersionID)
                .Append(Blank4)
            End With

            Return s.ToString
        End Function

        '----------------------------------------------------------------------

        Public Function GetKey() As String
            ' Reads m_SpecimenID rather than the property, so the key holds the unhashed, unpadded
            ' ID.
            Return GetKey(m_SpecimenID)
        End Function

        Public Shared Function GetKey(ByVal specimenID As String) As String
            ' A Nothing ID formats as an empty string, so this key part is then empty rather than
            ' failing.
            Return String.Format("{0}", specimenID)
        End Function

    End Class

    '----------------------------------------------------------------------

    Public Class SpecimenDataSection
        Inherits SectionTemplate

        ''' <summary>
        ''' Widths add up to 33 characters.
        ''' </summary>
        Private Class FieldLengths
            Public Const SpecimenSource As Integer = 3
            Public Const SpecimenReceptionDate As Integer = 8
            Public Const SpecimenCollectionDate As Integer = 8
            Public Const Blank As Integer = 13
            Public Const BacterialCultureResult As Integer = 1
        End Class

        ''' <summary>
        ''' Values written for the one-character culture result: "1" when positive, a space
        ''' otherwise.
        ''' </summary>
        Private Class CultreResults
            Public Const Positive As String = "1"
            Public Const Negative As String = " "
        End Class

        '-----------------------------------------------------

        Private m_SpecimenSource As Integer
        Private m_SpecimenReceptionDate As Date = Date.MinValue
        Private m_SpecimenCollectionDate As Date = Date.MinValue

        Private m_BacterialCultureResult As Boolean = False


        Public ReadOnly Property SpecimenSource As String
            Get
                ' The source is stored as a number, so a source never set writes "0".
                Return ClampString(m_SpecimenSource.ToString, FieldLengths.SpecimenSource, " "c)
            End Get
        End Property

        Public Sub SetSpecimenSource(ByVal value As Long)
            m_SpecimenSource = value
        End Sub


        Public ReadOnly Property SpecimenReceptionDate As String
            Get
                ' Formatted with the inherited DateFormatString; a date never set writes
                ' Date.MinValue in that format.
                Return ClampString(m_SpecimenReceptionDate.ToString(DateFormatString), FieldLengths.SpecimenReceptionDate, " "c)
            End Get
        End Property

        Public Sub SetSpecimenReceptionDate(ByVal value As Date)
            m_SpecimenReceptionDate = value
        End Sub


        Public ReadOnly Property SpecimenCollectionDate As String
            Get
                Return ClampString(m_SpecimenCollectionDate.ToString(DateFormatString), FieldLengths.SpecimenCollectionDate, " "c)
            End Get
        End Property

        Public Sub SetSpecimenCollectionDate(ByVal value As Date)
            m_SpecimenCollectionDate = value
        End Sub


        Public ReadOnly Property Blank As String
            Get
                Return ClampString(String.Empty, FieldLengths.Blank, " "c)
            End Get
        End Property

        Public ReadOnly Property BacterialCultureResult As String
            Get
                ' The flag defaults to False, so a sample whose result was never set writes a
                ' blank.
                If m_BacterialCultureResult = True Then
                    Return ClampString(CultreResults.Positive, FieldLengths.BacterialCultureResult, " "c)
                Else
                    Return ClampString(CultreResults.Negative, FieldLengths.BacterialCultureResult, " "c)
                End If
            End Get
        End Property

        Public Sub SetBacterialCultureResult(ByVal value As Boolean)
            m_BacterialCultureResult = value
        End Sub

        '----------------------------------------------------------------------

        Public Overrides Function ToString() As String
            Dim s As New StringBuilder

            With s
                .Append(SpecimenSource)
                .Append(SpecimenReceptionDate)
                .Append(SpecimenCollectionDate)
                .Append(Blank)
                .Append(BacterialCultureResult)
            End With

            Return s.ToString
        End Function

        '----------------------------------------------------------------------

        Public Function GetKey() As String
            ' Collection date and source form the key; the reception date is not part of it.
            Return GetKey(m_SpecimenCollectionDate, m_SpecimenSource)
        End Function

        Public Shared Function GetKey(ByVal specimenCollectionDate As Date, ByVal specimenSource As Long) As String
            ' The date uses the same DateFormatString as the written field, while the source is
            ' the bare number, so source 7 appends "7" with no padding.
            Return String.Format("{0}{1}", specimenCollectionDate.ToString(DateFormatString), specimenSource)
        End Function

    End Class

    '----------------------------------------------------------------------

    Public Class BacterialTestDataSection
        Inherits SectionTemplate

        ''' <summary>
        ''' Slot count of the layout: five isolate headers and five blocks of test results are
        ''' written whether filled or blank.
        ''' </summary>
        Private Const NumIsolates As Integer = 5
        ''' <summary>
        ''' Equals the value List.FindIndex returns when nothing matches.
        ''' </summary>
        Public Const InvalidIsolateIndex As Integer = -1

        Property Isolates As List(Of Isolate)

        Public Sub New()
            Isolates = New List(Of Isolate)
        End Sub

        ''' <summary>
        ''' Isolates are added as they are read, up to five.
        ''' </summary>
        Public ReadOnly Property IsolateSpaceAvailable As Boolean
            Get
                ' Isolates is a public list and nothing here stops more being added to it; this
                ' property only reports whether fewer than five are present.
                Return Isolates.Count < NumIsolates
            End Get
        End Property

        ''' <summary>
        ''' The isolates read, then empty ones up to five.
        ''' </summary>
        Private Function AllIsolateSlots() As List(Of Isolate)
            ' Copies the list, so padding never adds blank isolates to Isolates itself. If five or
            ' more are present the loop adds none and all of them are returned.
            Dim slots As New List(Of Isolate)(Isolates)
            Do While slots.Count < NumIsolates
                slots.Add(New Isolate)
            Loop
            Return slots
        End Function

        Public Overrides Function ToString() As String
            Dim s As New StringBuilder

            ' All isolate headers (7 characters each at full width) come first, then all
            ' test-result blocks in the same isolate order. With two isolates read, slots three to
            ' five write a blank header and a block of 50 blank results.
            For Each isolate As Isolate In AllIsolateSlots()
                s.Append(isolate)
            Next

            For Each isolate As Isolate In AllIsolateSlots()
                s.Append(isolate.WriteTestResults)
            Next


            Return s.ToString
        End Function

        '----------------------------------------------------------------------

        ''' <summary>
        '''     Finds the index of the first unused isolate
        ''' </summary>
        Public Function FindNextIsolateIndex() As Integer
            ' Returns the position of the first isolate with no field set, or InvalidIsolateIndex
            ' (-1) when each one has data or the list is empty.
            If Isolates.Exists(Function(i) i.HasData = False) Then
                Return Isolates.FindIndex(Function(i) i.HasData = False)
            Else
                Return InvalidIsolateIndex
            End If
        End Function

        '----------------------------------------------------------------------

        Public Class Isolate
            Inherits SectionTemplate

            ''' <summary>
            ''' Each isolate's block holds 50 results of 16 characters at full width, 800 per
            ''' isolate and 4000 for the five slots.
            ''' </summary>
            Private Const NumTestResults As Integer = 50
            Public Const InvalidTestResultIndex As Integer = -1


            Private Class FieldLengths
                Public Const IsolatedBacterium As Integer = 4
                Public Const QuantificationOfBacterialAmount As Integer = 1
                Public Const AmountOfBacterium As Integer = 1
                Public Const Blank As Integer = 1

                ''' <summary>
                ''' Equals the sum of the four widths above, so a blank isolate takes the same space
                ''' as a filled one.
                ''' </summary>
                Public Const TotalSegmentLength As Integer = 7
            End Class

            '-----------------------------------------------------

            Private Property m_HasData As Boolean = False

            Private m_IsolatedBacterium As Integer
            Private m_QuantificationOfBacterialAmount As Integer
            Private m_AmountOfBacterium As Integer

            ''' <summary>
            ''' Becomes True as soon as any setter runs, even with a zero value, and nothing sets it
            ''' back to False.
            ''' </summary>
            Public ReadOnly Property HasData As Boolean
                Get
                    Return m_HasData
                End Get
            End Property

            Public ReadOnly Property IsolatedBacterium As String
                Get
                    ' Stored as a number, so an isolate that has other data but no bacterium
                    ' writes "0".
                    Return ClampString(m_IsolatedBacterium.ToString, FieldLengths.IsolatedBacterium, " "c)
                End Get
            End Property

            Public Sub SetIsolatedBacterium(ByVal value As Long)
                m_HasData = True
                m_IsolatedBacterium = value
            End Sub


            Public ReadOnly Property QuantificationOfBacterialAmount As String
                Get
                    Return ClampString(m_QuantificationOfBacterialAmount.ToString, FieldLengths.QuantificationOfBacterialAmount, " "c)
                End Get
            End Property

            Public Sub SetQuantificationOfBacterialAmount(ByVal value As Integer)
                m_HasData = True
                m_QuantificationOfBacterialAmount = value
            End Sub


            Public ReadOnly Property AmountOfBacterium As String
                Get
                    Return ClampString(m_AmountOfBacterium.ToString, FieldLengths.AmountOfBacterium, " "c)
                End Get
            End Property

            ''' <summary>
            ''' Exact powers of ten are tested before the ranges. So 1000 gives 2, 5000 falls to 7,
            ''' and 200000 falls to 8; below 1000 (500 too) gives 1, and 10^7 or more gives 6.
            ''' </summary>
            Public Sub SetAmountOfBacterium(ByVal value As Decimal)
                m_HasData = True

                ' Comparisons are made on the Double form of the Decimal. For example, 10000 gives
                ' 3 rather than 7, 1000000 gives 5 rather than 8, 3000000 gives 8, and a negative
                ' amount gives 1. Together the branches cover every value, so each call sets a
                ' code.
                If CType(value, Double) < 10 ^ 3 Then
                    m_AmountOfBacterium = 1
                ElseIf CType(value, Double) = 10 ^ 3 Then
                    m_AmountOfBacterium = 2
                ElseIf CType(value, Double) = 10 ^ 4 Then
                    m_AmountOfBacterium = 3
                ElseIf CType(value, Double) = 10 ^ 5 Then
                    m_AmountOfBacterium = 4
                ElseIf CType(value, Double) = 10 ^ 6 Then
                    m_AmountOfBacterium = 5
                ElseIf CType(value, Double) >= 10 ^ 7 Then
                    m_AmountOfBacterium = 6
                ElseIf CType(value, Double) >= 10 ^ 3 AndAlso CType(value, Double) < 10 ^ 5 Then
                    m_AmountOfBacterium = 7
                ElseIf CType(value, Double) >= 10 ^ 5 AndAlso CType(value, Double) < 10 ^ 7 Then
                    m_AmountOfBacterium = 8
                End If
            End Sub


            Public ReadOnly Property Blank As String
                Get
                    Return ClampString(String.Empty, FieldLengths.Blank, " "c)
                End Get
            End Property

            '-----------------------------------------------------

            Property TestResults As List(Of TestResult)

            Public Sub New()
                ' Each isolate starts with no results; WriteTestResults still writes 50 blank
                ' slots for it.
                TestResults = New List(Of TestResult)
            End Sub

            ''' <summary>
            ''' Test results are added as they are read, up to 50.
            ''' </summary>
            Public ReadOnly Property TestResultSpaceAvailable As Boolean
                Get
                    ' Like IsolateSpaceAvailable, this only reports whether fewer than 50 are
                    ' held; the public list itself accepts more.
                    Return TestResults.Count < NumTestResults
                End Get
            End Property

            '----------------------------------------------------------------------

            Public Overrides Function ToString() As String
                ' An isolate with no field set writes TotalSegmentLength spaces, so a blank slot
                ' keeps later fields in place.
                If m_HasData = True Then
                    Dim s As New StringBuilder

                    With s
                        .Append(IsolatedBacterium)
                        .Append(QuantificationOfBacterialAmount)
                        .Append(AmountOfBacterium)
                        .Append(Blank)
                    End With

                    Return s.ToString
                Else
                    Return ClampString(String.Empty, FieldLengths.TotalSegmentLength, " "c)
                End If
            End Function


            Public Function WriteTestResults() As String
                Dim s As New StringBuilder

                ' Results are written in list order, then fresh TestResult objects, which have no
                ' data and write as blanks, fill the rest up to 50. With 3 results the padding
                ' loop runs from 3 to 49, adding 47; with 50 or more it adds none.
                For Each testResult As TestResult In TestResults
                    s.Append(testResult)
                Next
                For emptySlot As Integer = TestResults.Count To NumTestResults - 1
                    s.Append(New TestResult)
                Next

                Return s.ToString
            End Function

            '----------------------------------------------------------------------

            ''' <summary>
            '''     Finds the index of the first unused test
            ''' </summary>
            Public Function FindNextTestResultIndex() As Integer
                ' Returns -1 (InvalidTestResultIndex) when each result has data or the list is
                ' empty.
                Return TestResults.FindIndex(Function(t) t.HasData = False)
            End Function

            '----------------------------------------------------------------------

            Public Class TestResult
                Inherits SectionTemplate

                Private Class FieldLengths
                    Public Const AntimicrobialAgent As Integer = 4
                    Public Const SusceptibilityTestMethod As Integer = 2

                    Public Const MicSign As Integer = 1
                    Public Const MicValue As Integer = 5

                    Public Const ZoneDiameter As Integer = 2

                    Public Const InterpretationRis As Integer = 1
                    Public Const InterpretationSign As Integer = 1

                    ''' <summary>
                    ''' Equals the sum of the seven widths above (4+2+1+5+2+1+1).
                    ''' </summary>
                    Public Const TotalSegmentLength As Integer = 16
                End Class

                ''' <summary>
                ''' Sign strings as they arrive in the input. MicSign's setter matches them exactly,
                ''' and anything else, including "=", maps to Equal.
                ''' </summary>
                Public Class CALNEVIO_MicEtestSigns
                    Public Const LessThan As String = "<"
                    Public Const GreaterThan As String = ">"
                    Public Const LessOrEqual As String = "<="
                    Public Const GreaterOrEqual As String = ">="
                    Public Const Equal As String = ""
                End Class

                ''' <summary>
                ''' Numeric sign codes written to the one-character MicSign field. Equal (0) is
                ''' written as a blank and the others as their digit, 1 to 4.
                ''' </summary>
                Public Enum CALSAZA_MicEtestSigns
                    Equal = 0 ' ""
                    LessThan
                    GreaterThan
                    LessOrEqual
                    GreaterOrEqual
                End Enum

                ''' <summary>
                ''' MicValue is padded with '0' characters instead of spaces.
                ''' </summary>
                Private Const MicPaddingChar As Char = "0"c
                ''' <summary>
                ''' When the agent code equals this constant, the stored MIC is multiplied by
                ''' SXT_Multiplier before it is written.
                ''' </summary>
                Private Const SXT_Code As Integer = 2726
                Private Const MIC_DecimalPlaces As Integer = 3
                Private Const SXT_Multiplier As Decimal = 20D

                ''' <summary>
                ''' A stored MIC of 0.5 becomes 10. Only the written string changes; m_MicValue
                ''' keeps the input.
                ''' </summary>
                Private Function MapSxtToCALSAZA(ByVal value As Decimal) As Decimal
                    Return value * SXT_Multiplier
                End Function

                '-----------------------------------------------------

                Private Property m_HasData As Boolean = False

                Private m_AntimicrobialAgent As Integer
                Private m_SusceptibilityTestMethod As Integer

                Private m_MicSign As Integer
                Private m_MicValue As Decimal

                Private m_ZoneDiameter As Integer

                Private m_InterpretationRis As String = String.Empty
                Private m_InterpretationSign As Integer


                ''' <summary>
                ''' Set by any setter, including the sign and interpretation setters when their
                ''' input is unrecognized, so such a result is written in full instead of as blanks.
                ''' </summary>
                Public ReadOnly Property HasData As Boolean
                    Get
                        Return m_HasData
                    End Get
                End Property


                Public ReadOnly Property AntimicrobialAgent As String
                    Get
                        Return ClampString(m_AntimicrobialAgent.ToString, FieldLengths.AntimicrobialAgent, " "c)
                    End Get
                End Property

                Public Sub SetAntimicrobialAgent(ByVal value As Long)
                    m_HasData = True
                    m_AntimicrobialAgent = value
                End Sub


                Public ReadOnly Property SusceptibilityTestMethod As String
                    Get
                        Return ClampString(m_SusceptibilityTestMethod.ToString, FieldLengths.SusceptibilityTestMethod, " "c)
                    End Get
                End Property

                Public Sub SetSusceptibilityTestMethod(ByVal value As Integer)
                    m_HasData = True
                    m_SusceptibilityTestMethod = value
                End Sub


                Public Property MicSign As String
                    Get
                        ' Zero, which is both Equal and the unset default, writes a blank rather
                        ' than "0".
                        If m_MicSign = 0 Then
                            Return ClampString(String.Empty, FieldLengths.MicSign, " "c)
                        Else
                            Return ClampString(m_MicSign.ToString, FieldLengths.MicSign, " "c)
                        End If
                    End Get
                    Set(ByVal value As String)
                        m_HasData = True

                        ' Only exact matches count: "<=" gives 3, "<" gives 1, and "=" or Nothing
                        ' gives 0.
                        Select Case value
                            Case CALNEVIO_MicEtestSigns.LessThan : m_MicSign = CALSAZA_MicEtestSigns.LessThan
                            Case CALNEVIO_MicEtestSigns.GreaterThan : m_MicSign = CALSAZA_MicEtestSigns.GreaterThan
                            Case CALNEVIO_MicEtestSigns.LessOrEqual : m_MicSign = CALSAZA_MicEtestSigns.LessOrEqual
                            Case CALNEVIO_MicEtestSigns.GreaterOrEqual : m_MicSign = CALSAZA_MicEtestSigns.GreaterOrEqual
                            Case Else : m_MicSign = CALSAZA_MicEtestSigns.Equal
                        End Select
                    End Set
                End Property


                Public ReadOnly Property MicValue As String
                    Get
                        Dim convertedValue As Decimal = m_MicValue
                        ' The agent is checked at read time, so the agent and MIC setters can be
                        ' called in either order.
                        If m_AntimicrobialAgent = SXT_Code Then convertedValue = MapSxtToCALSAZA(convertedValue)
                        ' Math.Round on a Decimal rounds halves to even by default, so 0.0625
                        ' becomes 0.062 and 0.0635 becomes 0.064.
                        convertedValue = Math.Round(convertedValue, MIC_DecimalPlaces)

                        ' A value equal to its ceiling is whole and is written with
                        ' Decimal.ToString; any fraction goes through F3. Both forms use the
                        ' current culture's decimal separator.
                        If Decimal.Compare(Math.Ceiling(convertedValue), convertedValue) = 0 Then
                            Return ClampString(convertedValue.ToString, FieldLengths.MicValue, MicPaddingChar)
                        Else
                            ' F3 always gives three decimals, so 1.5 writes "1.500". The result is
                            ' passed to ClampString with width 5 and the '0' pad character.
                            Return ClampString(String.Format("{0:F3}", convertedValue), FieldLengths.MicValue, MicPaddingChar)
                        End If
                    End Get
                End Property


                Public Sub SetMicValue(ByVal value As Decimal)
                    m_HasData = True
                    m_MicValue = value
                End Sub


                Public ReadOnly Property ZoneDiameter As String
                    Get
                        ' Stored as an integer, so a result that has other data but no diameter
                        ' writes "0".
                        Return ClampString(m_ZoneDiameter.ToString, FieldLengths.ZoneDiameter, " "c)
                    End Get
                End Property

                Public Sub SetZoneDiameter(ByVal value As Integer)
                    m_HasData = True
                    m_ZoneDiameter = value
                End Sub


                Public Property InterpretationRis As String
                    Get
                        Return ClampString(m_InterpretationRis, FieldLengths.InterpretationRis, " "c)
                    End Get
                    Set(ByVal value As String)
                        m_HasData = True

                        ' Any other input, such as "X" or an empty string, stores an empty string
                        ' and writes a blank.
                        If value = "R" OrElse value = "I" OrElse value = "S" Then
                            m_InterpretationRis = value
                        Else
                            m_InterpretationRis = String.Empty
                        End If
                    End Set
                End Property

                Public Property InterpretationSign As String
                    Get
                        Return ClampString(m_InterpretationSign.ToString, FieldLengths.InterpretationSign, " "c)
                    End Get
                    Set(ByVal value As String)
                        m_HasData = True

                        ' Unlike MicSign, an unmatched value stores 0 and writes "0", not a blank;
                        ' "++" writes "3".
                        Select Case value
                            Case "-" : m_InterpretationSign = 1
                            Case "+" : m_InterpretationSign = 2
                            Case "++" : m_InterpretationSign = 3
                            Case "+++" : m_InterpretationSign = 4
                            Case Else : m_InterpretationSign = 0
                        End Select
                    End Set
                End Property

                '-----------------------------------------------------

                Public Sub New()
                    m_InterpretationRis = String.Empty
                End Sub

                '----------------------------------------------------------------------

                Public Overrides Function ToString() As String
                    ' A result with no field set writes TotalSegmentLength spaces, so each of the
                    ' 50 slots keeps its width.
                    If m_HasData = True Then
                        Dim s As New StringBuilder

                        With s
                            .Append(Me.AntimicrobialAgent)
                            .Append(Me.SusceptibilityTestMethod)

                            .Append(Me.MicSign)
                            .Append(Me.MicValue)

                            .Append(Me.ZoneDiameter)

                            .Append(Me.InterpretationRis)
                            .Append(Me.InterpretationSign)
                        End With

                        Return s.ToString
                    Else
                        Return ClampString(String.Empty, FieldLengths.TotalSegmentLength, " "c)
                    End If
                End Function

            End Class

        End Class

    End Class

    '----------------------------------------------------------------------

    Public Class BasicPatientDataSection
        Inherits SectionTemplate

        ''' <summary>
        ''' Widths add up to 481 characters, 409 of them in the trailing Blank2.
        ''' </summary>
        Private Class FieldLengths
            Public Const SurveillanceCategory As Integer = 1
            Public Const FacilityCode As Integer = 5
            Public Const PatientID As Integer = 30

            Public Const Blank1 As Integer = 8

            Public Const Sex As Integer = 1
            Public Const DateOfBirth As Integer = 8

            Public Const HospitalStatus As Integer = 1
            Public Const Department As Integer = 3
            Public Const Ward As Integer = 15

            Public Const Blank2 As Integer = 409
        End Class

        '-----------------------------------------------------

        Private m_SurveillanceCategory As Integer
        Private m_FacilityCode As Integer

        Private m_PatientID As String = String.Empty

        Private m_Sex As String = String.Empty
        Private m_DateOfBirth As Date = Date.MinValue

        Private m_HospitalStatus As Integer
        Private m_Department As Integer
        Private m_Ward As String = String.Empty


        Public ReadOnly Property SurveillanceCategory As String
            Get
                Return ClampString(m_SurveillanceCategory.ToString, FieldLengths.SurveillanceCategory, " "c)
            End Get
        End Property

        Public Sub SetSurveillanceCategory(ByVal value As Integer)
            m_SurveillanceCategory = value
        End Sub


        Public ReadOnly Property FacilityCode As String
            Get
                ' The override wins whenever it is not -1. The number is padded with '0' rather
                ' than spaces; with no override, a stored code of 42 is passed as "42" with width
                ' 5 and pad '0'.
                Return ClampString(If(FacilityCodeOverride <> -1, FacilityCodeOverride, m_FacilityCode).ToString, FieldLengths.FacilityCode, "0"c)
            End Get
        End Property

        Public Sub SetFacilityCode(ByVal value As Long)
            m_FacilityCode = value
        End Sub


        Public Property PatientID As String
            Get
                ' As with the specimen ID, hashing happens on each read, and the stored ID stays
                ' raw for GetKey.
                Dim hashedID As String = If(HashPatientID, CALSAZA_Hasher.HashString(m_PatientID, FieldLengths.PatientID, " "c, False, True), m_PatientID)

                Return ClampString(hashedID, FieldLengths.PatientID, " "c)
            End Get
            Set(ByVal value As String)
                m_PatientID = value
            End Set
        End Property

        Public ReadOnly Property Blank1 As String
            Get
                Return ClampString(String.Empty, FieldLengths.Blank1, " "c)
            End Get
        End Property

        Public Property Sex As String
            Get
                ' Uppercased after clamping to one character, so "f" writes "F".
                Return ClampString(m_Sex, FieldLengths.Sex, " "c).ToUpperInvariant
            End Get
            Set(ByVal value As String)
                m_Sex = value
            End Set
        End Property


        Public ReadOnly Property DateOfBirth As String
            Get
                Return ClampString(m_DateOfBirth.ToString(DateFormatString), FieldLengths.DateOfBirth, " "c)
            End Get
        End Property

        Public Sub SetDateOfBirth(ByVal value As Date)
            m_DateOfBirth = value
        End Sub


        Public ReadOnly Property HospitalStatus As String
            Get
                Return ClampString(m_HospitalStatus.ToString, FieldLengths.HospitalStatus, " "c)
            End Get
        End Property

        Public Sub SetHospitalStatus(ByVal value As Integer)
            m_HospitalStatus = value
        End Sub

        Public ReadOnly Property Department As String
            Get
                Return ClampString(m_Department.ToString, FieldLengths.Department, " "c)
            End Get
        End Property

        Public Sub SetDepartment(ByVal value As Long)
            m_Department = value
        End Sub

        ''' <summary>
        ''' Read from the data file for the record, but the CALSAZA layout has no place for them
        ''' (they fall in Blank2), so they are kept here and not written.
        ''' </summary>
        Public Property AdmissionDate As Date = Date.MinValue
        Public Property Age As String = String.Empty
        Public Property Institution As String = String.Empty

        Public Sub SetAdmissionDate(ByVal value As Date)
            AdmissionDate = value
        End Sub


        Public Property Ward As String
            Get
                Return ClampString(m_Ward, FieldLengths.Ward, " "c)
            End Get
            Set(ByVal value As String)
                m_Ward = value
            End Set
        End Property


        Public ReadOnly Property Blank2 As String
            Get
                Return ClampString(String.Empty, FieldLengths.Blank2, " "c)
            End Get
        End Property

        '----------------------------------------------------------------------

        Public Overrides Function ToString() As String
            Dim s As New StringBuilder

            With s
                .Append(SurveillanceCategory)
                .Append(FacilityCode)
                .Append(PatientID)

                .Append(Blank1)

                .Append(Sex)
                .Append(DateOfBirth)

                .Append(HospitalStatus)
                .Append(Department)
                .Append(Ward)

                .Append(Blank2)
            End With

            Return s.ToString
        End Function

        '----------------------------------------------------------------------

        Public Function GetKey() As String
            ' Uses the sample's stored facility code, never FacilityCodeOverride, and the unhashed
            ' patient ID.
            Return GetKey(m_FacilityCode, m_PatientID)
        End Function

        Public Shared Function GetKey(ByVal facilityCode As Long, ByVal patientID As String) As String
            ' The code appears as a bare number, unpadded: facility 42 and patient "P1" give
            ' "42P1", while the written field carries the '0'-padded form.
            Return String.Format("{0}{1}", facilityCode, patientID)
        End Function

    End Class

End Class
End Namespace
