' Prepares the output form from a finished analysis and then prints, exports or shows the results,
' depending on the analysis output choice. One long function does the work in stages. First it
' copies its arguments into form-level fields and works out how many summary date columns there
' are. Next it reads the study-specific rows from the shared DAO recordset into arrays, and it
' copies only the visible columns into a second, short results table. Last it decides whether
' tables and graphs are shown and fills the graph selection lists and the legend. Other members of
' the form class later read the fields it fills.
Imports Microsoft.VisualBasic.Compatibility

Namespace CALNEVIO
Partial Friend Class frmOutputBox
    Inherits System.Windows.Forms.Form

    '=================================================================================================
    '------------------------------------ Loading form  -------------------------------------------------
    '=================================================================================================

    Public Function LoadOutputForm(ByRef dbAnalysisTempFile As DAO.Database, ByRef rstAnalysisTempFile As DAO.Recordset, _
                                   ByRef PrintPart As Integer, _
                                   ByRef CurrentResultsTable As String, _
                                   ByRef locCurrentAnalysisOrganism As String, _
                                   ByRef NumIsolates As Integer, _
                                   ByRef ExportFilePath As String, _
                                   ByRef ExportFileName As String, _
                                   ByRef TheOutputFileFormat As String, _
                                   ByRef NXY(,) As Integer, _
                                   ByRef TheSummaryColumnHeadings() As String, _
                                   ByRef TheSummaryColumnFieldType As String, _
                                   ByRef TheTimeInterval As String, _
                                   ByRef TheLowestDate As Object, _
                                   ByRef TheHighestDate As Object, _
                                   ByRef TheProfileDrugsTotalCurrent() As Integer, _
                                   ByRef TheProfileDrugsPrimaryCurrent() As Integer, _
                                   ByRef IfDisplayMessageBoxes As Boolean, _
                                   ByRef IfSaTScanNoResults As Boolean, _
                               Optional ByVal CALSAZA_Month As Date = Nothing) As Boolean

        ' Guards against re-entry. A second call made while one is still running returns False at
        ' once and changes nothing. This early return happens before the Try block, so the Finally
        ' block does not clear the flag on this path; the flag still belongs to the call that is
        ' running.
        If Me_OpeningOutputForm Then
            Return False
        End If
        ' The flag is set before the Try block, and the Finally block clears it on every exit from
        ' that block. These exits are the normal end, the no-results jump to Exit_Sub, and an
        ' exception.
        Me_OpeningOutputForm = True

        Try
            '   Load OutputBoxForm


            Dim i As Integer, j As Integer
            ' Starts empty. Unless the study is 3 or 5, it is later replaced with a copy of
            ' g_LabDataFields.
            Dim DbFields(-1) As DataField
            Dim FieldName As String = String.Empty
            Dim TotalDrugsStr As String = String.Empty
            Dim PrimaryDrugsStr As String = String.Empty
            Dim k As Integer


            Dim NumOutputFieldsShort As Integer = 0
            Dim RecNum1 As Integer
            Dim DrugCodeName As String = String.Empty
            Dim TrueStuffFound As Boolean
            Dim CountStatsIndexValid As Integer
            Dim DrugName As String = String.Empty
            Dim EditMaxConcentratonValues As Boolean
            Dim ColPrintStatus As String = String.Empty
            Dim ColScreenStatus As String = String.Empty
            Dim ColExportStatus As String = String.Empty
            Dim NumSingleLabDataFields As Integer
            Dim NumRowVariables As Integer
            Dim NumCols As Integer
            Dim TheString As String


            '   Other data:   ClusterDates information

            Dim FirstProfileClusterField As String = String.Empty
            Dim SecondProfileClusterField As String = String.Empty
            Dim ThirdProfileClusterField As String = String.Empty
            Dim TheClusteringMethod As Integer
            Dim ThisLongText() As String = New String() {}
            Dim ThisLongTextKeyValuePairs() As String = New String() {}
            Dim SomeLongText As String = String.Empty


            ' Adds two new labels to lblRowsColumn on each call, each 20 pixels high, and places
            ' them on the form's Controls collection.
            lblRowsColumn.Add(New Label With {.Text = "ROWS"})
            lblRowsColumn.Add(New Label With {.Text = "Columns"})
            For RecNum1 = 0 To lblRowsColumn.Count - 1
                lblRowsColumn(RecNum1).Height = 20
                Me.Controls.Add(lblRowsColumn.Item(RecNum1))
            Next RecNum1

            '   Store data as global variables to be used with other routines
            m1_dbAnalysisTempFile = dbAnalysisTempFile
            ' The recordset is shared by reference with the caller. Later steps move its cursor to
            ' EOF while reading and then call MoveFirst again, so the caller gets it back in
            ' whatever position this method leaves it.
            m1_rstAnalysisTempFile = rstAnalysisTempFile
            m_CurrentRecordsetIndex = 0
            m_CurrentResultsTable = CurrentResultsTable
            m_AnalysisOrganismText = locCurrentAnalysisOrganism
            m_PrintPart = PrintPart
            m_NumIsolates = NumIsolates
            ' Slot 0 of m_StatsIndexSelected is never filled. The graph list building later
            ' appends entries from index 1 onward.
            ReDim m_StatsIndexSelected(0)

            m_showTable = False
            m_ShowGraph = False

            ' The sort arrays are reset to a single empty slot each time the form is loaded.
            ReDim m_SortFieldNames(0)
            ReDim m_SortFieldAscending(0)

            m1_DisplayMessageBoxes = IfDisplayMessageBoxes

            m_SummaryColumnFieldType = TheSummaryColumnFieldType

            ' Only the lowest date is kept on the form. The highest date is used locally for the
            ' column count and is also passed on to DefineOutputDataFields.
            m_LowestDate = TheLowestDate

            '   Get AnalysisSummaryColumnTimeInterval
            Dim MakeSummaryColumnHeadings As Boolean = False
            ' Chooses the date interval for summary columns and decides whether this run has
            ' summary headings at all. Study 4 with summary option 2, or option 3 when PrintPart
            ' is 2, uses headings. Study 9 uses them only for PrintPart 2, study 10 always does,
            ' and study 14 does for every part except 3. Any other study leaves
            ' MakeSummaryColumnHeadings False.
            With g_Analysis
                Select Case .Study
                    Case 4 '  Profiles
                        m1_AnalysisSummaryColumnTimeInterval = .ProfileSummaryColumnTimeInterval
                        If g_Analysis.ProfileListingAndSummaryOption = 2 Or
                            (g_Analysis.ProfileListingAndSummaryOption = 3 And PrintPart = 2) Then
                            MakeSummaryColumnHeadings = True
                        End If
                    Case 9  '   Line listing
                        m1_AnalysisSummaryColumnTimeInterval = .ListingSummaryColumnTimeInterval
                        If PrintPart = 2 Then
                            MakeSummaryColumnHeadings = True
                        End If
                    Case 10  '   Line listing summary
                        MakeSummaryColumnHeadings = True
                        m1_AnalysisSummaryColumnTimeInterval = .ListingSummaryColumnTimeInterval
                    Case 14 '   Cluster alerts
                        If PrintPart <> 3 Then   '   Not log book
                            MakeSummaryColumnHeadings = True
                            m1_AnalysisSummaryColumnTimeInterval = .ClusterAlertsColumnTimeInterval
                        Else
                            ' For study 14 part 3 the interval field is not assigned here. It
                            ' keeps any earlier value, or falls back to "yyyy" just below.
                            MakeSummaryColumnHeadings = False
                        End If

                End Select
            End With

            ' An empty interval falls back to years, so the DateDiff call below always gets an
            ' interval string.
            If m1_AnalysisSummaryColumnTimeInterval = String.Empty Then
                m1_AnalysisSummaryColumnTimeInterval = "yyyy"
            End If

            If MakeSummaryColumnHeadings Then
                If IsDate(m_LowestDate) AndAlso IsDate(TheHighestDate) Then
                    ' The count includes both ends of the range. With interval "yyyy" and a
                    ' highest date two calendar years after the lowest, DateDiff returns 2, giving
                    ' 3 columns. If either value is not a date, m_NumSummaryColumns is left as it
                    ' was.
                    m_NumSummaryColumns = DateDiff(m1_AnalysisSummaryColumnTimeInterval, m_LowestDate, TheHighestDate) + 1
                    ' A negative difference, when the highest date comes before the lowest, is
                    ' replaced by 12 columns. Any count above 200 is capped at 200.
                    If m_NumSummaryColumns < 0 Then m_NumSummaryColumns = (1) * 12
                    If m_NumSummaryColumns > 200 Then m_NumSummaryColumns = 200
                End If
            End If

            ' CurrentModule names the stage now running. It is reassigned at each major phase
            ' below.
            Dim CurrentModule As String = "ReadSelectedRecordsetData"
            Select Case g_Analysis.Study
                Case 3, 5    'Other analyses
                    '   Do nothing

                Case Else
                    ' Studies 3 and 5 skip the field list entirely. Every other study rebuilds
                    ' m_DatabaseFields from a copy of the lab data fields. Because ToArray copies,
                    ' entries appended to DbFields below do not change the number of entries in
                    ' g_LabDataFields.
                    ReDim m_DatabaseFields(0)
                    ReDim m_DatabaseFieldsOtherInfo(0)
                    DbFields = g_LabDataFields.ToArray
                    '   Define DataField list to be used in other functions


                    If g_Analysis.Study = 9 And g_Analysis.LineListingAndSummary Or
                        g_Analysis.Study = 10 Then
                        '   May need to add fields for age group and hospital day
                        'AGE
                        If g_LabDataFields(g_Analysis.ListingSummaryRowVariable1).dbName = "AGE" Or
                            g_LabDataFields(g_Analysis.ListingSummaryRowVariable2).dbName = "AGE" Or
                            g_LabDataFields(g_Analysis.ListingSummaryRowVariable3).dbName = "AGE" Then

                            ' Appends an AGE_GROUP entry when any of the three row variables is
                            ' AGE. Growth stops once the upper bound reaches 255; from then on the
                            ' new values are written over the last existing entry instead.
                            If UBound(DbFields) < 255 Then ReDim Preserve DbFields(UBound(DbFields) + 1)
                            DbFields(UBound(DbFields)).dbName = "AGE_GROUP"
                            DbFields(UBound(DbFields)).Description = "Age group"
                            DbFields(UBound(DbFields)).dbType = FieldTypes.Text
                            ' The field length fits the translated word "Unknown", doubled on
                            ' two-byte systems, with a minimum of 10. A 7-character translation
                            ' gives 7, which is raised to 10. On a two-byte system it gives 14,
                            ' which is kept.
                            Dim SomeLen As Integer = Len(modMiscellaneous.ivDictTranslate("Unknown"))
                            If g_TwoByteSystem Then SomeLen *= 2
                            DbFields(UBound(DbFields)).dbLength = IIf(SomeLen < 10, 10, SomeLen)
                            DbFields(UBound(DbFields)).IsolateListing = True
                        End If

                        '   HOSP_DAY
                        If g_LabDataFields(g_Analysis.ListingSummaryRowVariable1).dbName = "DATE_ADMIS" Or
                            g_LabDataFields(g_Analysis.ListingSummaryRowVariable2).dbName = "DATE_ADMIS" Or
                            g_LabDataFields(g_Analysis.ListingSummaryRowVariable3).dbName = "DATE_ADMIS" Then

                            ' Same rule as the age group: a HOSP_DAY entry is added when any row
                            ' variable is DATE_ADMIS. It has the same 255 growth limit and the
                            ' same length calculation.
                            If UBound(DbFields) < 255 Then ReDim Preserve DbFields(UBound(DbFields) + 1)
                            DbFields(UBound(DbFields)).dbName = "HOSP_DAY"
                            DbFields(UBound(DbFields)).Description = "Hospital day"
                            DbFields(UBound(DbFields)).dbType = FieldTypes.Text
                            Dim SomeLen As Integer = Len(modMiscellaneous.ivDictTranslate("Unknown"))
                            If g_TwoByteSystem Then SomeLen *= 2
                            DbFields(UBound(DbFields)).dbLength = IIf(SomeLen < 10, 10, SomeLen)
                            DbFields(UBound(DbFields)).IsolateListing = True
                        End If

                    End If

                    ' Given the extended field list, this call fills m_DatabaseFields and
                    ' m_DatabaseFieldsOtherInfo. NumSingleLabDataFields is not assigned anywhere
                    ' else in this method. Its later use, to split single fields from COLUMNn
                    ' fields, therefore depends on what this call leaves in it.
                    DefineOutputDataFields(CurrentResultsTable, DbFields, m_DatabaseFields, m_DatabaseFieldsOtherInfo, TheSummaryColumnHeadings, TheTimeInterval, TheLowestDate, TheHighestDate, 0, False, TheProfileDrugsTotalCurrent, NumSingleLabDataFields)
            End Select

            Select Case g_Analysis.Study

                Case 3, 5    'Scatterplot, time series
                    Dim AnalysisOutput As DAO.Recordset
                    ' Reads the totals and regression values from the current (first) record of
                    ' ANALYSISOUTPUT and then closes that recordset. A Null in any of these fields
                    ' would make the CInt or CSng conversion throw, which sends control to the
                    ' Catch block.
                    AnalysisOutput = dbAnalysisTempFile.OpenRecordset("ANALYSISOUTPUT")
                    With AnalysisOutput
                        m_GraphTot = CInt(.Fields.Item("GRAPH_TOT").Value)
                        m_RegressTot = CInt(.Fields.Item("REG_TOT").Value)
                        m_Beta0 = CSng(.Fields.Item("REG_BETA0").Value)
                        m_Beta1 = CSng(.Fields.Item("REG_BETA1").Value)
                        m_RegressionR = CSng(.Fields.Item("REG_R").Value)
                        .Close()
                    End With   ' AnalysisOutput

                    ' Sizes the scatter grid from the number of histogram bars for the X and Y
                    ' drugs' test methods. Only indexes 1 and up are copied from the caller's NXY,
                    ' so row 0 and column 0 stay at zero.
                    ReDim m_NXY(g_AnalysisOptions.NumBarsHistogram(MIC(g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod)), _
                                g_AnalysisOptions.NumBarsHistogram(MIC(g_LabDrugs(g_Analysis.YAxisAntibioticNum).TestMethod)))
                    For i = 1 To g_AnalysisOptions.NumBarsHistogram(MIC(g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod))
                        For j = 1 To g_AnalysisOptions.NumBarsHistogram(MIC(g_LabDrugs(g_Analysis.YAxisAntibioticNum).TestMethod))
                            m_NXY(i, j) = NXY(i, j)
                        Next j
                    Next i

                Case 1    'RIS
                    ' The arrays end up with one unused slot 0 and one slot per record, added as
                    ' rows are read. Records are the second dimension of m_DrugQuantResults
                    ' because ReDim Preserve can only resize the last dimension of a
                    ' multi-dimensional array.
                    ReDim m_RisStats(UBound(g_AnalysisCurrentLabDrugs) + UBound(g_AnalysisCurrentDrugAdditionalBreakpoints))
                    ReDim m_DrugQuantResults(g_AnalysisOptions.NumBarsHistogram(0) + g_AnalysisOptions.NumBarsHistogram(1), UBound(g_AnalysisCurrentLabDrugs) + UBound(g_AnalysisCurrentDrugAdditionalBreakpoints))
                    ReDim m_RisStats(0)    ' Starting array at 1, to agree with drug listing order
                    ReDim m_DrugQuantResults(g_AnalysisOptions.NumBarsHistogram(0) + g_AnalysisOptions.NumBarsHistogram(1), 0)
                    ReDim m_MethodHasQuant(1)

                    Dim rstRisTemp As DAO.Recordset
                    Dim Counter As Integer

                    ' rstRisTemp is another reference to the shared result recordset, not a copy.
                    ' Reading it leaves the shared cursor at EOF.
                    rstRisTemp = m1_rstAnalysisTempFile
                    With rstRisTemp
                        If .RecordCount >= 1 Then
                            .MoveFirst()
                            Counter = 0
                            Do While Not .EOF
                                Counter = Counter + 1
                                ReDim Preserve m_RisStats(Counter)
                                ReDim Preserve m_DrugQuantResults(g_AnalysisOptions.NumBarsHistogram(0) + g_AnalysisOptions.NumBarsHistogram(1), Counter)

                                ' Wrapping the value in String.Format turns a Null field into an
                                ' empty string, and Val then gives 0. Missing numbers therefore
                                ' become 0 instead of throwing. j1 is later used to index
                                ' g_AnalysisCurrentLabDrugs.
                                Dim j1 As Integer = Val(String.Format("{0}", .Fields.Item("DRUG_NUM").Value))
                                m_RisStats(Counter).DrugNum = j1

                                m_RisStats(Counter).BreakpointDrugNumber = Val(String.Format("{0}", .Fields.Item("DRUG_NUM1").Value))
                                m_RisStats(Counter).DrugCode = String.Format("{0}", .Fields.Item("DRUG_CODE").Value)
                                m_RisStats(Counter).DrugName = String.Format("{0}", .Fields.Item("DRUG_NAME").Value)
                                m_RisStats(Counter).Code1 = String.Format("{0}", .Fields.Item("CODE1").Value)
                                m_RisStats(Counter).Code2 = String.Format("{0}", .Fields.Item("CODE2").Value)
                                Dim Code3Text As String = String.Format("{0}", .Fields.Item("CODE3").Value)
                                m_RisStats(Counter).Description1 = String.Format("{0}", .Fields.Item("DESCRIPT1").Value)
                                m_RisStats(Counter).Description2 = String.Format("{0}", .Fields.Item("DESCRIPT2").Value)
                                Dim Description3Text As String = String.Format("{0}", .Fields.Item("DESCRIPT3").Value)
                                m_RisStats(Counter).NumTested = Val(String.Format("{0}", .Fields.Item("NUM_TESTED").Value))
                                m_RisStats(Counter).NumQuantTested = Val(String.Format("{0}", .Fields.Item("NUM_QUANT").Value))

                                With m_RisStats(Counter)
                                    ' The code shown for the drug is the part before the first
                                    ' underscore, so "ABC_X" gives "ABC". Empty codes and
                                    ' descriptions are left out, so Code1 "c1" with an empty Code2
                                    ' and Code3 gives "ABC - c1".
                                    Dim p As Integer = InStr(.DrugCode, "_")
                                    Dim CodeBase As String
                                    If p = 0 Then CodeBase = .DrugCode Else CodeBase = Left(.DrugCode, p - 1)
                                    .CodesCombined = CodeBase & IIf(.Code1 <> "", " - " & .Code1, "") & IIf(.Code2 <> "", " - " & .Code2, "") & IIf(Code3Text <> "", " - " & Code3Text, "")
                                    .DescriptionsCombined = .DrugName & IIf(.Description1 <> "", " - " & .Description1, "") & IIf(.Description2 <> "", " - " & .Description2, "") & IIf(Description3Text <> "", " - " & Description3Text, "")
                                End With

                                ' The RISCounts option chooses between the percentage fields
                                ' (PERC_*) and the count fields (NUM_*). Only percentage mode
                                ' reads a confidence interval. In counts mode LowerCI and UpperCI
                                ' keep their default values.
                                If Not g_AnalysisOptions.RISCounts Then
                                    m_RisStats(Counter).RR = Val(String.Format("{0}", .Fields.Item("PERC_RES").Value))
                                    m_RisStats(Counter).II = Val(String.Format("{0}", .Fields.Item("PERC_INT").Value))
                                    m_RisStats(Counter).SS = Val(String.Format("{0}", .Fields.Item("PERC_SUSC").Value))
                                    m_RisStats(Counter).Unk = Val(String.Format("{0}", .Fields.Item("PERC_UNK").Value))
                                    m_RisStats(Counter).NonSusc = Val(String.Format("{0}", .Fields.Item("PERC_NS").Value))
                                    Dim TempCI As String = String.Format("{0}", .Fields.Item("RES_CI").Value)
                                    ' RES_CI is split at its first hyphen. "12.5-20.1" gives a
                                    ' lower value of 12.5 and an upper value of 20.1. A string
                                    ' with no hyphen sets both bounds to 0.
                                    Dim k1 As Integer = InStr(TempCI, "-")
                                    If k1 > 0 Then
                                        m_RisStats(Counter).LowerCI = Val(Left(TempCI, k1 - 1))
                                        m_RisStats(Counter).UpperCI = Val(Mid(TempCI, k1 + 1))
                                    Else
                                        m_RisStats(Counter).LowerCI = 0
                                        m_RisStats(Counter).UpperCI = 0
                                    End If
                                Else
                                    m_RisStats(Counter).RR = Val(String.Format("{0}", .Fields.Item("NUM_RES").Value))
                                    m_RisStats(Counter).II = Val(String.Format("{0}", .Fields.Item("NUM_INT").Value))
                                    m_RisStats(Counter).SS = Val(String.Format("{0}", .Fields.Item("NUM_SUSC").Value))
                                    m_RisStats(Counter).Unk = Val(String.Format("{0}", .Fields.Item("NUM_UNK").Value))
                                    m_RisStats(Counter).NonSusc = Val(String.Format("{0}", .Fields.Item("NUM_NS").Value))
                                End If

                                ' Reads one histogram bar per loop, with the number of bars set by
                                ' the drug's test method. For method 0 the field names are ZONE_
                                ' plus (5 + bar), except for the last bar. With 30 bars, bars 1 to
                                ' 29 read ZONE_6 to ZONE_34 and bar 30 reads "ZONE_>34". Other
                                ' methods read MIC_ plus the trimmed usual MIC value for that bar.
                                For i = 1 To g_AnalysisOptions.NumBarsHistogram(g_LabDrugs(g_AnalysisCurrentLabDrugs(j1).DrugNumber).TestMethod)
                                    If g_LabDrugs(g_AnalysisCurrentLabDrugs(j1).DrugNumber).TestMethod = 0 Then
                                        If i <> g_AnalysisOptions.NumBarsHistogram(0) Then
                                            FieldName = String.Concat("ZONE_", 5 + i)
                                        Else
                                            FieldName = String.Concat("ZONE_>", g_AnalysisOptions.NumBarsHistogram(0) + 4)
                                        End If
                                    Else
                                        FieldName = String.Concat("MIC_", Trim(MicUsualValues(i)))
                                    End If
                                    FieldName = ValidateDBaseFieldName(FieldName)
                                    ' A Null bar value is stored as 0, so empty bars count as zero
                                    ' in later graphs.
                                    If Not IsDBNull(.Fields.Item(FieldName).Value) Then
                                        m_DrugQuantResults(i, Counter) = CSng(.Fields.Item(FieldName).Value)
                                    Else
                                        m_DrugQuantResults(i, Counter) = 0
                                    End If
                                Next i

                                .MoveNext()

                            Loop
                        End If
                    End With
                    rstRisTemp = Nothing

                Case 6    'RIS summary
                    Dim rstRisSummaryTemp As DAO.Recordset
                    Dim Counter As Integer
                    rstRisSummaryTemp = m1_rstAnalysisTempFile
                    ' From field index 10 onward, the summary record has two equal halves. The
                    ' first half holds one susceptible value per drug and the second half holds
                    ' the matching tested count. With 30 fields, DrugCount is 10: fields 10 to 19
                    ' are read as Susceptible and fields 20 to 29 as NumTestedByDrug.
                    Dim FirstField As Integer = 10
                    ReDim m_RisSummaryStats(0)

                    With rstRisSummaryTemp
                        Dim DrugCount As Integer = (rstRisSummaryTemp.Fields.Count - FirstField) / 2
                        If .RecordCount >= 1 Then
                            .MoveFirst()
                            Counter = 0
                            Do While Not .EOF
                                Counter = Counter + 1
                                ReDim Preserve m_RisSummaryStats(Counter)
                                m_RisSummaryStats(Counter).Organism = String.Format("{0}", rstRisSummaryTemp.Fields.Item("ORGANISM").Value)
                                m_RisSummaryStats(Counter).Code1 = String.Format("{0}", rstRisSummaryTemp.Fields.Item("CODE1").Value)
                                m_RisSummaryStats(Counter).Code2 = String.Format("{0}", rstRisSummaryTemp.Fields.Item("CODE2").Value)
                                m_RisSummaryStats(Counter).Description1 = String.Format("{0}", rstRisSummaryTemp.Fields.Item("DESCRIPT1").Value)
                                m_RisSummaryStats(Counter).Description2 = String.Format("{0}", rstRisSummaryTemp.Fields.Item("DESCRIPT2").Value)
                                With m_RisSummaryStats(Counter)
                                    ' The combined strings are built from the bare organism before
                                    ' the organism text gets DESCRIPT1 appended below. The order
                                    ' of these two steps decides what each string contains.
                                    .CodesCombined = .Organism & IIf(.Code1 <> "", " - " & .Code1, "") & IIf(.Code2 <> "", " - " & .Code2, "")
                                    .DescriptionsCombined = .Organism & IIf(.Description1 <> "", " - " & .Description1, "") & IIf(.Description2 <> "", " - " & .Description2, "")
                                End With
                                If String.Format("{0}", rstRisSummaryTemp.Fields.Item("DESCRIPT1").Value) <> String.Empty Then
                                    m_RisSummaryStats(Counter).Organism = m_RisSummaryStats(Counter).Organism & " - " & rstRisSummaryTemp.Fields.Item("DESCRIPT1").Value
                                End If
                                ' OnePerPatientOption 0 takes the total from NUM_TESTED. Any other
                                ' value takes it from NUM_PATIEN.
                                If g_AnalysisOptions.OnePerPatientOption = 0 Then
                                    m_RisSummaryStats(Counter).NumTestedTotal = String.Format("{0}", rstRisSummaryTemp.Fields.Item("NUM_TESTED").Value)
                                Else
                                    m_RisSummaryStats(Counter).NumTestedTotal = String.Format("{0}", rstRisSummaryTemp.Fields.Item("NUM_PATIEN").Value)
                                End If
                                ' Each record gets 1-based per-drug arrays of DrugCount + 1 slots,
                                ' with slot 0 unused.
                                ReDim Preserve m_RisSummaryStats(Counter).DrugTested(DrugCount)
                                ReDim Preserve m_RisSummaryStats(Counter).Susceptible(DrugCount)
                                ReDim Preserve m_RisSummaryStats(Counter).NumTestedByDrug(DrugCount)

                                For i = 1 To DrugCount
                                    If Counter = 1 Then
                                        ' Drug field names are stored only in element 1, while
                                        ' reading the first record. Later steps read drug names
                                        ' from m_RisSummaryStats(1) alone, so the other elements'
                                        ' DrugTested arrays stay empty.
                                        m_RisSummaryStats(1).DrugTested(i) = String.Format("{0}", rstRisSummaryTemp.Fields.Item(FirstField + i - 1).Name)
                                    End If
                                    m_RisSummaryStats(Counter).Susceptible(i) = Val(String.Format("{0}", rstRisSummaryTemp.Fields.Item(FirstField + i - 1).Value))
                                    m_RisSummaryStats(Counter).NumTestedByDrug(i) = Val(String.Format("{0}", rstRisSummaryTemp.Fields.Item(FirstField + i - 1 + DrugCount).Value))
                                Next i

                                .MoveNext()

                            Loop
                        End If
                    End With

                    rstRisSummaryTemp = Nothing

                ' Studies 4, 9, 10 and 14 read rows only when summary headings were requested.
                ' Otherwise m_LineListSummary is not rebuilt here.
                Case 4, 9, 10, 14
                    '   9      Line listing
                    '   10     Line listing summary
                    '   14  Cluster alerts

                    If MakeSummaryColumnHeadings Then
                        Dim rstLineListSummaryTemp As DAO.Recordset
                        Dim Counter As Integer
                        rstLineListSummaryTemp = m1_rstAnalysisTempFile

                        ReDim m_LineListSummary(0)


                        With rstLineListSummaryTemp
                            '   Kludge for 32K characters in .01%
                            NumRowVariables = (rstLineListSummaryTemp.Fields.Count - NumSingleLabDataFields)

                            If .RecordCount >= 1 Then
                                .MoveFirst()
                                Counter = 0
                                ' Cluster date strings are read for study 4 with profile cluster
                                ' detection, for studies 9 and 10 with listing cluster detection,
                                ' and always for study 14.
                                m_RetrieveClusterInfo = False
                                Select Case g_Analysis.Study
                                    Case 4
                                        If g_Analysis.ProfileSummaryClusterDetection Then
                                            m_RetrieveClusterInfo = True
                                            TheClusteringMethod = g_AnalysisClusterDetectionOptions.AnalysisMethod
                                        End If
                                    Case 9, 10
                                        If g_Analysis.LineListingSummaryClusterDetection Then
                                            m_RetrieveClusterInfo = True
                                            TheClusteringMethod = g_AnalysisClusterDetectionOptions.AnalysisMethod
                                        End If
                                    Case 14  'Cluster alerts
                                        m_RetrieveClusterInfo = True
                                        TheClusteringMethod = g_AnalysisClusterDetectionOptions.AnalysisMethod
                                End Select
                                Do While Not .EOF
                                    Counter = Counter + 1
                                    ReDim Preserve m_LineListSummary(Counter)
                                    ' m_ClusterDates grows in step with m_LineListSummary, so the
                                    ' same index refers to the same row in both arrays.
                                    ReDim Preserve m_ClusterDates(Counter)
                                    Select Case g_Analysis.Study

                                        Case 4    '   Profiles

                                            m_LineListSummary(Counter).RowCode1 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("PROFILE").Value)

                                            ' The long profile text is used as the first row
                                            ' description when it is not blank. Otherwise the
                                            ' short profile code is used.
                                            If Trim(String.Format("{0}", rstLineListSummaryTemp.Fields.Item("PROFLONG").Value)) <> String.Empty Then
                                                m_LineListSummary(Counter).RowDescription1 = Trim(String.Format("{0}", rstLineListSummaryTemp.Fields.Item("PROFLONG").Value))
                                            Else
                                                m_LineListSummary(Counter).RowDescription1 = Trim(String.Format("{0}", rstLineListSummaryTemp.Fields.Item("PROFILE").Value))
                                            End If
                                            m_LineListSummary(Counter).RowCode2 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("CODE1").Value)
                                            m_LineListSummary(Counter).RowDescription2 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("DESCRIPT1").Value)
                                            m_LineListSummary(Counter).RowCode3 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("CODE2").Value)
                                            m_LineListSummary(Counter).RowDescription3 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("DESCRIPT2").Value)

                                            m_LineListSummary(Counter).NumTestedTotal = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("NUMISOLATE").Value)

                                        Case 9, 10   '  Line listingg and summary
                                            m_LineListSummary(Counter).RowCode1 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("CODE1").Value)
                                            m_LineListSummary(Counter).RowDescription1 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("DESCRIPT1").Value)
                                            m_LineListSummary(Counter).RowCode2 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("CODE2").Value)
                                            m_LineListSummary(Counter).RowDescription2 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("DESCRIPT2").Value)
                                            m_LineListSummary(Counter).RowCode3 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("CODE3").Value)
                                            m_LineListSummary(Counter).RowDescription3 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("DESCRIPT3").Value)
                                            m_LineListSummary(Counter).NumTestedTotal = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("NUMISOLATE").Value)

                                        Case 14   '   Cluster alerts
                                            m_LineListSummary(Counter).RowCode1 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("CLUSTCODE").Value)
                                            m_LineListSummary(Counter).RowDescription1 = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("CLUSTDESC").Value)

                                    End Select

                                    With m_LineListSummary(Counter)

                                        ' For profiles, the codes join as "code2 - code3:
                                        ' profile", so code2 "A" with an empty code3 and profile
                                        ' "P" gives "A: P". The descriptions start with the
                                        ' Organism field of the current record, which is the same
                                        ' recordset as the one being read, followed by the
                                        ' non-empty descriptions 2 and 3 and then ":
                                        ' description1".
                                        If g_Analysis.Study = 4 Then
                                            .RowCodesCombined = IIf(.RowCode2 <> "", .RowCode2, "") & _
                                                IIf(.RowCode3 <> "", " - " & .RowCode3, "")
                                            If .RowCode2 <> String.Empty Or .RowCode3 <> String.Empty Then .RowCodesCombined = .RowCodesCombined & ": "
                                            .RowCodesCombined = .RowCodesCombined & Trim(.RowCode1)

                                            .RowDescriptionsCombined = String.Empty & m1_rstAnalysisTempFile.Fields.Item("Organism").Value & _
                                                   IIf(.RowDescription2 <> "", " - " & .RowDescription2, "") & _
                                                   IIf(.RowDescription3 <> "", " - " & .RowDescription3, "") & ": " & .RowDescription1

                                        Else
                                            ' Other studies join the non-empty codes and
                                            ' descriptions in order 1, 2, 3, separated by " - ".
                                            .RowCodesCombined = Trim(.RowCode1) & _
                                                IIf(.RowCode2 <> "", " - " & .RowCode2, "") & _
                                                IIf(.RowCode3 <> "", " - " & .RowCode3, "")
                                            .RowDescriptionsCombined = .RowDescription1 & _
                                                 IIf(.RowDescription2 <> "", " - " & .RowDescription2, "") & _
                                                   IIf(.RowDescription3 <> "", " - " & .RowDescription3, "")
                                        End If

                                        ' ColumnCode gets one more slot than the number of data
                                        ' columns, and only element 1's copy is filled with
                                        ' headings later. ColumnData uses indexes 0 to
                                        ' NumRowVariables - 1, one for each COLUMNn field.
                                        ReDim Preserve .ColumnCode(NumRowVariables)
                                        ReDim Preserve .ColumnData(NumRowVariables)
                                        For i = 0 To NumRowVariables - 1
                                            .ColumnData(i) = Val(String.Format("{0}", rstLineListSummaryTemp.Fields.Item("COLUMN" & i).Value))
                                        Next i
                                    End With

                                    If m_RetrieveClusterInfo Then

                                        ' The ClustDates text is split on commas, and each piece
                                        ' is split on a colon into a start and an optional end.
                                        ' The loop uses entries from index 1. A piece with no end
                                        ' gets an end date equal to its start, so "a:b,c" gives
                                        ' the ranges a to b and c to c.
                                        SomeLongText = String.Format("{0}", rstLineListSummaryTemp.Fields.Item("ClustDates").Value)
                                        ParseDelimitedLine(SomeLongText, ",", False, 0, ThisLongTextKeyValuePairs, 0, True)

                                        ReDim Preserve m_ClusterDates(Counter).StartDate(UBound(ThisLongTextKeyValuePairs))
                                        ReDim Preserve m_ClusterDates(Counter).EndDate(UBound(ThisLongTextKeyValuePairs))

                                        For i = 1 To UBound(ThisLongTextKeyValuePairs)
                                            ParseDelimitedLine(ThisLongTextKeyValuePairs(i), ":", False, 0, ThisLongText, 2, True)
                                            m_ClusterDates(Counter).StartDate(i) = ThisLongText(1)
                                            If UBound(ThisLongText) = 2 Then
                                                m_ClusterDates(Counter).EndDate(i) = ThisLongText(2)
                                            Else
                                                m_ClusterDates(Counter).EndDate(i) = ThisLongText(1)
                                            End If
                                        Next i
                                    End If

                                    .MoveNext()

                                Loop
                            End If
                        End With
                        ' Only the local reference is cleared. The shared recordset stays open and
                        ' is positioned at EOF.
                        rstLineListSummaryTemp = Nothing

                    End If

            End Select

            CurrentModule = "PrepareTables"

            If g_Analysis.Study <> 3 And g_Analysis.Study <> 5 Then 'RIS analysis'
                Select Case g_Analysis.Study
                    Case 4, 9, 10, 14  'Line listings and summaries
                        '   9  Line listing
                        '   10 Line listing summary
                        If MakeSummaryColumnHeadings Then
                            ' Column headings are written only into row 1, taken from the field
                            ' descriptions just after the single lab data fields. With 5 single
                            ' fields, COLUMN0 is headed by m_DatabaseFields(6), because the field
                            ' array is 1-based.
                            If UBound(m_LineListSummary) > 0 Then
                                For i = 0 To NumRowVariables - 1
                                    m_LineListSummary(1).ColumnCode(i) = m_DatabaseFields(NumSingleLabDataFields + 1 + i).Description.ToString
                                Next i
                            End If
                        End If
                End Select

                ' These arrays are 1-based and sized to the field list, with slot 0 unused.
                ReDim m_ColumnHasData(0)

                NumCols = UBound(m_DatabaseFields)
                ReDim m_ColumnWidths(1, NumCols)

                '   Find empty columns and initialize
                chkShowHiddenColumns.Visible =
                    Not g_Analysis.Study = 2 And
                    FindEmptyColumns(dbAnalysisTempFile, m1_rstAnalysisTempFile, m_DatabaseFieldsOtherInfo, m_ColumnHasData, m_CurrentResultsTable)

                ' An empty result still returns True. It skips the table building and jumps to
                ' Exit_Sub after the optional message. For study 14, IfSaTScanNoResults is set for
                ' the caller only when message boxes are enabled.
                If m1_rstAnalysisTempFile.RecordCount = 0 Then
                    If m1_DisplayMessageBoxes Then
                        MsgBox(ivDictTranslate("No results have been found matching your selection criteria."))
                        If g_Analysis.Study = 14 Then IfSaTScanNoResults = True
                    End If
                    GoTo Exit_Sub
                End If

                Select Case g_Analysis.Study
                    Case 1 '   RIS
                        '   Get drug results
                        LookForDiskMicData(m_DatabaseFields, m_ColumnHasData, m_MethodHasQuant(0), m_MethodHasQuant(1), EditMaxConcentratonValues)

                        For i = 1 To UBound(m_DatabaseFields)
                            RisZoneMICOutputDisplay(m_DatabaseFields(i).dbName, m_ColumnHasData(i), True, True, True, _
                                m_MethodHasQuant(0), m_MethodHasQuant(1), EditMaxConcentratonValues, ColScreenStatus, ColPrintStatus, ColExportStatus)
                            With m_DatabaseFieldsOtherInfo(i)
                                .ColumnScreenStatus = ColScreenStatus
                                .ColumnPrintStatus = ColPrintStatus
                                .ColumnExportStatus = ColExportStatus
                            End With
                        Next i
                    Case Else


                End Select   '      g_Analysis.Study

                ReDim m_DatabaseFieldsShort(UBound(m_DatabaseFields))
                ReDim m_DatabaseFieldsShortOtherInfo(UBound(m_DatabaseFields))
                ReDim m_ColumnHasDataShort(UBound(m_DatabaseFields))
                Dim NumOutputFields As Integer = m_DatabaseFields.Count - 1

                For i = 1 To NumOutputFields


                    ' Keeps every column except HIDDEN ones and HIDABLE ones without data. With 20
                    ' fields, 3 HIDDEN and 2 empty HIDABLE, 15 columns are kept at positions 1 to
                    ' 15 of the short arrays.
                    If m_DatabaseFieldsOtherInfo(i).ColumnScreenStatus = "HIDDEN" OrElse (Not m_ColumnHasData(i) AndAlso m_DatabaseFieldsOtherInfo(i).ColumnScreenStatus = "HIDABLE") Then Continue For
                    NumOutputFieldsShort += 1
                    m_DatabaseFieldsShort(NumOutputFieldsShort) = m_DatabaseFields(i)
                    m_DatabaseFieldsShortOtherInfo(NumOutputFieldsShort) = m_DatabaseFieldsOtherInfo(i)
                    m_ColumnHasDataShort(NumOutputFieldsShort) = True
                Next i
                ' The short arrays are trimmed to the number of columns kept. All kept entries in
                ' m_ColumnHasDataShort are True.
                ReDim Preserve m_DatabaseFieldsShort(NumOutputFieldsShort)
                ReDim Preserve m_DatabaseFieldsShortOtherInfo(NumOutputFieldsShort)
                ReDim Preserve m_ColumnHasDataShort(NumOutputFieldsShort)


                '   Create Short version of the database for output to screen, export, and printing

                '           Go through m_DataFields, looking for those with status of fixed, shown and showable with data
                CreateAccessTableDef(dbAnalysisTempFile, "AnalysisResultsShort", m_DatabaseFieldsShort)
                ' The new short table gets one row for each row of the full results. Values are
                ' copied by field name, which works because every short field was taken from the
                ' full field list. Both recordsets are rewound afterwards so that later display
                ' and printing start at the first record.
                OpenAccessRecordset(dbAnalysisTempFile, m1_rstAnalysisTempFileShort, "AnalysisResultsShort", 2)
                m1_rstAnalysisTempFile.MoveFirst()
                With m1_rstAnalysisTempFileShort
                    Do While Not m1_rstAnalysisTempFile.EOF
                        .AddNew()
                        Dim OutputFieldName As DAO.Field
                        For Each OutputFieldName In m1_rstAnalysisTempFileShort.Fields
                            m1_rstAnalysisTempFileShort.Fields.Item(OutputFieldName.Name).Value = m1_rstAnalysisTempFile.Fields.Item(OutputFieldName.Name).Value
                        Next
                        .Update(DAO.UpdateTypeEnum.dbUpdateRegular)
                        m1_rstAnalysisTempFile.MoveNext()
                    Loop
                    .MoveFirst()
                End With

                m1_rstAnalysisTempFile.MoveFirst()

                ' m_SplitPrintoutVariable names the field whose changes split the printout. It
                ' stays empty for studies 1, 3, 5 and 6 and for any study not listed here.
                m_SplitPrintoutVariable = String.Empty    '   No page breaks if most common isolate
                Select Case g_Analysis.Study
                    Case 1, 6    '   RIS, ris summary

                    Case 3, 5    '   Graphs
                        '   m_SplitPrintoutVariable not relevant
                    Case 4    '   Profiles
                        ' And binds tighter than Or here. Profiles are split by PROFILE when the
                        ' option is 1, or when it is 3 and PrintPart is 1. In both cases the
                        ' resistance profile sort variable must be off.
                        If (g_Analysis.ProfileListingAndSummaryOption = 1 Or
                            g_Analysis.ProfileListingAndSummaryOption = 3 And PrintPart = 1) And
                            Not g_AnalysisOptions.ResistanceProfilesSortVariable Then
                            m_SplitPrintoutVariable = "PROFILE"
                        End If

                    Case 7, 8    '  Comments, drug listing
                        If g_Analysis.Study = 8 Or m_PrintPart = 2 Then
                            m_SplitPrintoutVariable = "DRUG_CODE"
                        End If
                    Case 9, 10    '   Line listing, summary
                        ' Study 10 and part 2 of study 9 leave the split empty. Part 1 of study 9
                        ' splits by ORGANISM.
                        If g_Analysis.Study = 10 Or m_PrintPart = 2 Then
                            '   m_SplitPrintoutVariable not relevant
                        Else
                            m_SplitPrintoutVariable = "ORGANISM"
                        End If
                    Case 12
                        m_SplitPrintoutVariable = "ORGANISM"
                    Case Else
                End Select   '      g_Analysis.Study


                ResetDatabaseFieldsDisplay(0) 'index of defaults controls array, that reverts everything to display defaults

                ' IfAji is True for part 1 of study 9 with isolate alerts, and always for study
                ' 12.
                Dim IfAji As Boolean = False
                Select Case g_Analysis.Study
                    Case 9  ' Line listings
                        If PrintPart = 1 And g_Analysis.LineListingIsolateAlerts Then
                            IfAji = True
                        End If
                    Case 12
                        IfAji = True
                End Select

                If IfAji Then
                    '   Find index to IMPORTANT_SPECIES respgrp
                    ReDim m_ImportantSpeciesFieldNumber(1)
                    For i = 1 To UBound(m_DatabaseFieldsShort)
                        If m_DatabaseFieldsShort(i).dbName = "IMP_SPECIE" Then
                            m_ImportantSpeciesFieldNumber(0) = i
                            Exit For
                        End If
                    Next i
                    For i = 1 To UBound(m_DatabaseFields)
                        If m_DatabaseFields(i).dbName = "IMP_SPECIE" Then
                            m_ImportantSpeciesFieldNumber(1) = i
                            Exit For
                        End If
                    Next i
                End If


            Else
                ' Graph studies 3 and 5 skip the whole table stage.
                chkShowHiddenColumns.Visible = False

            End If

            CurrentModule = "PrepareGraphs"

            m_showTable = False     ' Initialize both options to false, then
            m_ShowGraph = False     '   assign them to the right value

            With g_Analysis
                Select Case .Study
                    '   define what is to be shown
                    Case 1          'RIS analysis
                        ' RIS shows tables and graphs according to the RIS options.
                        m_showTable = .RisShowTables
                        m_ShowGraph = .RisShowGraphs

                    Case 9  '   Line listing
                        ' Line listing uses the summary options only for part 2 of a
                        ' listing-and-summary run. Otherwise it shows a table and no graph.
                        If .LineListingAndSummary AndAlso
                            PrintPart = 2 Then    'If line listing and summary
                            m_showTable = .LineListingSummaryShowTables
                            m_ShowGraph = .LineListingSummaryShowGraphs
                        Else    '   Just line listing
                            m_showTable = True
                            m_ShowGraph = False
                        End If

                    Case 3, 5
                        'Scatter plot, time series
                        m_showTable = False
                        m_ShowGraph = True
                        ' Graph type is set only for studies 3 and 5.
                        m_GraphType = "SCATTERPLOT"

                    Case 4          'Profiles        
                        ' Profiles use the summary show options when the option is 2 or PrintPart
                        ' is 2. Every other profile run shows the table only.
                        If g_Analysis.ProfileListingAndSummaryOption = 2 Or
                            PrintPart = 2 Then
                            m_showTable = .ProfileSummaryShowTables
                            m_ShowGraph = .ProfileSummaryShowGraphs
                        Else
                            ' profile listing only, show tables but not graphs
                            m_showTable = True
                            m_ShowGraph = False
                        End If

                    Case 6          'RIS drug summary        
                        m_showTable = .RisSummaryShowTables
                        m_ShowGraph = .RisSummaryShowGraphs


                    Case 7 To 8    ' comments, drug dictionary
                        'Comments, drug dictionary
                        m_showTable = True
                        m_ShowGraph = False

                    Case 10          'Line listing summary        
                        m_showTable = .LineListingSummaryShowTables
                        m_ShowGraph = .LineListingSummaryShowGraphs

                    Case 11 To 13   ' duplicates, versions, profile check
                        'Frequent duplicates, versions of drug dictionary, profile check
                        m_showTable = True
                        m_ShowGraph = False

                    Case 14
                        ' For cluster alerts, option 1 uses the detail options and option 2 the
                        ' summary options. Option 3 uses the details for part 1 and the summary
                        ' for later parts. Any other option value leaves both flags False.
                        Select Case .ClusterAlertsDailyAndConsolidatedOption
                            Case 1 'Daily tables
                                m_showTable = .ClusterAlertsDetailsShowTables
                                m_ShowGraph = .ClusterAlertsDetailsShowGraphs
                            Case 2
                                m_showTable = .ClusterAlertsSummaryShowTables
                                m_ShowGraph = .ClusterAlertsSummaryShowGraphs
                            Case 3
                                If PrintPart = 1 Then
                                    m_showTable = .ClusterAlertsDetailsShowTables
                                    m_ShowGraph = .ClusterAlertsDetailsShowGraphs
                                Else
                                    ' Compares the part of the results table name before its first
                                    ' underscore. "IsolateListingClusters_x" or
                                    ' "ProfileListingClusters_x" gives a table with no graph.
                                    ' Other names use the summary options.
                                    If Not Left(CurrentResultsTable, InStr(CurrentResultsTable, "_") - 1) = "IsolateListingClusters" And
                                    Not Left(CurrentResultsTable, InStr(CurrentResultsTable, "_") - 1) = "ProfileListingClusters" Then
                                        m_showTable = .ClusterAlertsSummaryShowTables
                                        m_ShowGraph = .ClusterAlertsSummaryShowGraphs
                                    Else
                                        m_showTable = True
                                        m_ShowGraph = False
                                    End If
                                End If
                        End Select

                End Select

            End With    'g_Analysis

            '   Must fill in the lstGraphSelection with information
            For k = 0 To 1
                ' List 0 holds the rows or categories to graph and list 1 the series or columns.
                ' Both lists are cleared and refilled on every load.
                With lstGraphSelection.Item(k)
                    .Items.Clear()
                    Select Case g_Analysis.Study
                        '   define what is to be shown
                        Case 1          'RIS analysis
                            If k = 0 Then
                                .Items.Add(ivDictTranslate("Resistant"))
                                .Items.Add(ivDictTranslate("Intermediate"))
                                .Items.Add(ivDictTranslate("Susceptible"))
                                .Items.Add(ivDictTranslate("Unknown"))
                                .Items.Add(ivDictTranslate("Number tested"))
                            Else
                                ' Only drugs with quantitative results appear in the second list.
                                ' This array maps list positions back to m_RisStats indexes: if
                                ' only drugs 1 and 3 qualify, list items 0 and 1 map to 1 and 3.
                                ReDim m_CurrentRisStatsIndexFromList(UBound(m_RisStats))
                                For i = 1 To UBound(m_RisStats)
                                    If m_RisStats(i).NumQuantTested <> 0 Then
                                        .Items.Add(m_RisStats(i).DescriptionsCombined)
                                        m_CurrentRisStatsIndexFromList(.Items.Count - 1) = i

                                    End If
                                Next i
                            End If

                        Case 6          'RIS drug summary        
                            '   define what is to be shown
                            CountStatsIndexValid = 0
                            If k = 0 Then
                                For i = 1 To UBound(m_RisSummaryStats)
                                    .Items.Add(m_RisSummaryStats(i).CodesCombined)
                                Next i
                            Else
                                ' A drug is listed only if at least one row has a tested count
                                ' above zero for it. m_StatsIndexSelected(n) records the drug
                                ' index behind the nth listed item, so list index + 1 gives n.
                                For i = 1 To UBound(m_RisSummaryStats(1).DrugTested)
                                    TrueStuffFound = False
                                    For j = 1 To UBound(m_RisSummaryStats)
                                        If m_RisSummaryStats(j).NumTestedByDrug(i) > 0 Then
                                            TrueStuffFound = True
                                            Exit For
                                        End If
                                    Next j
                                    If TrueStuffFound Then   '   Must be at least one isolate to include in lst
                                        CountStatsIndexValid += 1
                                        ReDim Preserve m_StatsIndexSelected(UBound(m_StatsIndexSelected) + 1)
                                        m_StatsIndexSelected(CountStatsIndexValid) = i
                                        DrugName = m_RisSummaryStats(1).DrugTested(i)
                                        ' Takes the drug field name without its first character,
                                        ' looks up the antibiotic number, and uses that drug's
                                        ' name as the list text. This replaces the raw field name
                                        ' assigned on the line above.
                                        DrugName = g_LabDrugs(GetAntibioticNumber(Mid(m_RisSummaryStats(1).DrugTested(i), 2))).DrugName
                                        .Items.Add(DrugName)
                                    End If
                                Next i
                            End If
                        Case 4, 9, 10, 14 'Profiles summary, line listing, line listing summary, cluster alerts
                            '   9 line listing
                            '   10 line listing summary
                            '   14 cluster alerts
                            If MakeSummaryColumnHeadings Then
                                If k = 0 Then
                                    For i = 1 To UBound(m_LineListSummary)
                                        .Items.Add(m_LineListSummary(i).RowDescriptionsCombined)
                                    Next i
                                Else
                                    '   In LineListingSummary2, date headings are placed in TheProfileSummaryHeadings(i)
                                    '   This routine, m_LineListSummary(i).columndata(i) has the data for each row, by column

                                    For i = 0 To UBound(m_LineListSummary(1).ColumnData)
                                        TrueStuffFound = False
                                        For j = 1 To UBound(m_LineListSummary)
                                            If m_LineListSummary(j).ColumnData(i) > 0 Then
                                                TrueStuffFound = True
                                                Exit For
                                            End If
                                        Next j
                                        If TrueStuffFound Then   '   Must be at least one isolate to include in lst
                                            CountStatsIndexValid += 1
                                            ReDim Preserve m_StatsIndexSelected(UBound(m_StatsIndexSelected) + 1)
                                            m_StatsIndexSelected(CountStatsIndexValid) = i
                                            .Items.Add(m_LineListSummary(1).ColumnCode(i))
                                        End If
                                    Next i
                                End If
                            End If

                        Case 5,
                             7 To 8        ' comments, drug dictionary, graphs? 
                            'Have already read them, no need to do again.

                    End Select '      g_Analysis.Study

                    ' Selecting the first row item hands drawing to whatever handler is attached
                    ' to the list's selection event. When list 0 is empty, the graph is drawn
                    ' directly instead, as a scatter plot for studies 3 and 5 and as an empty
                    ' histogram otherwise.
                    If k = 0 Then     'I have to graph the first thing on the list
                        If .Items.Count >= 1 Then
                            .SelectedIndex = 0
                        Else
                            Select Case g_Analysis.Study
                                Case 3, 5   'Scatter plot
                                    GraphXY()
                                Case Else
                                    GraphHistogram("", 0)
                            End Select
                        End If
                    End If
                End With
            Next k

            '   Assign ProfileAbxHeadings for those analyses where it is appropriate

            CurrentModule = "AdjustOutputLegend"

            Select Case g_Analysis.Study
                Case 3, 5    'Graphs

                    ' The legend describes the regression line only when that option is on. Test
                    ' method 0 is labelled as it stands, and methods 1 and 2 are wrapped as
                    ' log2(...). TotalDrugsStr and PrimaryDrugsStr are reused here to hold the Y
                    ' and X axis labels.
                    If g_AnalysisOptions.RegressionLine Then
                        'Put background information in the lstOutputGraphs
                        'Start y parameter
                        Select Case g_LabDrugs(g_Analysis.YAxisAntibioticNum).TestMethod
                            Case 0
                                TotalDrugsStr = g_TestMethodTextShort(g_LabDrugs(g_Analysis.YAxisAntibioticNum).TestMethod)   'Y axis
                            Case 1, 2
                                TotalDrugsStr = "log2(" & g_TestMethodTextShort(g_LabDrugs(g_Analysis.YAxisAntibioticNum).TestMethod) & ")"
                        End Select
                        Select Case g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod
                            Case 0
                                PrimaryDrugsStr = g_TestMethodTextShort(g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod)   'X axis
                            Case 1, 2
                                PrimaryDrugsStr = "log2(" & g_TestMethodTextShort(g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod) & ")"
                        End Select

                        With lstProfileAbxLegend
                            ' Dividing by 1 gives a single legend column as wide as the list.
                            .ColumnWidth = .ClientSize.Width / 1
                            .Items.Add("  " & g_LabDrugs(g_Analysis.YAxisAntibioticNum).DrugName & " (" & g_TestMethodTextShort(g_LabDrugs(g_Analysis.YAxisAntibioticNum).TestMethod) & ")" & " vs. " & _
                                g_LabDrugs(g_Analysis.XAxisAntibioticNum).DrugName & " (" & g_TestMethodTextShort(g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod) & ")")

                            ' A negative slope is shown with a minus sign and its absolute value.
                            ' Beta0 1.234 with beta1 -0.5 prints "Y = 1.23 - 0.5 X".
                            If m_Beta1 >= 0 Then
                                .Items.Add("  " & TotalDrugsStr & " = " & VB6.Format(m_Beta0, "###0.0#") & " + " & VB6.Format(m_Beta1, "#0.0#") & " " & PrimaryDrugsStr)
                            Else
                                .Items.Add("  " & TotalDrugsStr & " = " & VB6.Format(m_Beta0, "###0.0#") & " - " & VB6.Format(Math.Abs(m_Beta1), "#0.0#") & " " & PrimaryDrugsStr)
                            End If
                            ' A correlation value of exactly 99 is not shown.
                            If m_RegressionR <> 99 Then .Items.Add("  " & "r = " & VB6.Format(m_RegressionR, "0.00"))

                            '   Add a note about the numbers that are included when the axes are times 2, if appropriate, giving percent or numbers
                            .Items.Add("")
                            If Not g_AnalysisOptions.ScatterPlotCounts Then .Items.Add("  " & ivDictTranslate("Numbers represent the percent of the total number of isolates.")) _
                            Else .Items.Add("  " & ivDictTranslate("Numbers represent the number of isolates."))

                        End With    'lstProfileAbxLegend
                    End If

                Case 4  'Profiles
                    ' Builds one "letter = code" legend line per profile drug. The loop runs over
                    ' the bounds of the primary array but takes drug numbers from the total array,
                    ' so the total array must be at least as long. Breakpoints are added unless
                    ' test methods are combined.
                    ReDim m_ProfileAbxHeadings(UBound(TheProfileDrugsPrimaryCurrent))
                    For i = 1 To UBound(TheProfileDrugsPrimaryCurrent)
                        j = TheProfileDrugsTotalCurrent(i)
                        With g_AnalysisCurrentLabDrugs(j)
                            m_ProfileAbxHeadings(i) = g_LabDrugs(j).DrugProfileLetter & " = " & g_LabDrugs(j).DrugCodeDisplay
                            If Not g_AnalysisOptions.CombineTestMethods Then m_ProfileAbxHeadings(i) = m_ProfileAbxHeadings(i) & " " & FormatBreaks(.LowBreakPoint, .HighBreakPoint, g_LabDrugs(j).TestMethod)
                        End With
                    Next i
                    With lstProfileAbxLegend
                        ' When selection criteria exist, the legend uses three columns and no
                        ' symbol key. Otherwise it uses four columns, and the key lists what a
                        ' letter, a space, "-" and "?" mean. The intermediate note goes under
                        ' Resistant or under Susceptible, depending on ProfileIntWithSusc.
                        If UBound(g_Criteria) <> 0 Or UBound(g_DrugCriteria) <> 0 Then
                            .ColumnWidth = .ClientSize.Width / 3
                        Else
                            .ColumnWidth = .ClientSize.Width / 4
                            .Items.Add(ivDictTranslate("Letter") & " = " & ivDictTranslate("Resistant"))
                            If Not g_AnalysisOptions.ProfileIntWithSusc Then .Items.Add("      " & ivDictTranslate("Or intermediate"))
                            .Items.Add(ivDictTranslate("Space") & " = " & ivDictTranslate("Susceptible"))
                            If g_AnalysisOptions.ProfileIntWithSusc Then .Items.Add("      " & ivDictTranslate("Or intermediate"))
                            .Items.Add("-      = " & ivDictTranslate("Not tested"))
                            .Items.Add("?      = " & ivDictTranslate("No interpretation possible"))
                        End If

                        For i = 1 To UBound(m_ProfileAbxHeadings)
                            .Items.Add(m_ProfileAbxHeadings(i))
                        Next i

                    End With    'lstProfileAbxLegend

            End Select

            CurrentModule = "MakeOutput"
            ' Output choice 1 prints and choice 2 exports a data file, and both close the form
            ' afterwards. Choice 3 prepares the form for viewing on screen. Any other value does
            ' none of these.
            Select Case g_Analysis.OutputChoice   'Array position 3 is the View Screen button
                Case 1     ' Print directly to printer

                    ResetDatabaseFieldsDisplay(1) 'index of defaults controls array, that reverts everything to screen display defaults
                    Select Case g_Analysis.Study
                        Case 1 'RIS
                            ' RIS sends output to the printer only for part 1.
                            If m_PrintPart = 1 Then
                                PrintOutputRoutine()
                            End If

                        Case 3, 5   'Scatterplot, time series
                            PrintGraphToPrinter()

                        Case Else   'All other printing choices
                            PrintOutputRoutine()

                    End Select

                    ' After printing, the form is closed while this method is still running. The
                    ' method then continues to Exit_Sub and returns True.
                    Close()

                Case 2     'Output to a data file:
                    ResetDatabaseFieldsDisplay(1) 'index of defaults controls array, that reverts everything to screen display defaults

                    Dim ColOpt As Boolean = False

                    ' Each cluster row variable above 0 names a lab data field, and -1 stands for
                    ' the profile. A value of 0, or any other value, leaves that field name empty
                    ' for the export.
                    Select Case g_Analysis.ClusterAlertsRowVariable1
                        Case Is > 0
                            FirstProfileClusterField = g_LabDataFields(g_Analysis.ClusterAlertsRowVariable1).dbName
                        Case -1
                            FirstProfileClusterField = "PROFILE"

                    End Select

                    Select Case g_Analysis.ClusterAlertsRowVariable2
                        Case Is > 0
                            SecondProfileClusterField = g_LabDataFields(g_Analysis.ClusterAlertsRowVariable2).dbName
                        Case -1
                            SecondProfileClusterField = "PROFILE"

                    End Select
                    Select Case g_Analysis.ClusterAlertsRowVariable3
                        Case Is > 0
                            ThirdProfileClusterField = g_LabDataFields(g_Analysis.ClusterAlertsRowVariable3).dbName
                        Case -1
                            ThirdProfileClusterField = "PROFILE"

                    End Select

                    ' For dBASE output, the export file name is mapped before saving and unmapped
                    ' again after the save and after the form is closed.
                    Dim ExportFile As FileName = New FileName(ExportFileName, ExportFilePath, ExportFilePath, ExportFileName)
                    If TheOutputFileFormat = DataFileFormats.DBASE Then
                        ExportFile = FileHelper.CreateDbfFileMapping(ExportFile, True)
                    End If
                    ' Exports the full results table, not the short one, together with all column
                    ' and statistics data. Message display is turned off in batch mode.
                    SaveRecordsetToFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, _
                                        m_CurrentResultsTable, ExportFile.FilePath, ExportFile.FileName, TheOutputFileFormat, _
                                        m_DatabaseFields, m_DatabaseFieldsOtherInfo, m_ColumnHasData, _
                                        m_PrintPart, m_AnalysisOrganismText, m_PerctRes, m_PerctInt, _
                                        m_PerctSusc, m_PerctUnk, m_PerctNonSusc, m_ProfileAbxHeadings, _
                                        m_NumIsolates, m_GraphTot, _
                                        m_RegressTot, _
                                    m_Beta0, m_Beta1, m_RegressionR, ColOpt, FirstProfileClusterField, SecondProfileClusterField, ThirdProfileClusterField, g_LabDataFields(g_Analysis.ClusterAlertsColumnVariable).dbName, _
                                    Not g_BatchMode, False, CALSAZA_Month)

                    Close()
                    If TheOutputFileFormat = DataFileFormats.DBASE Then
                        ExportFile = FileHelper.UnmapFile(ExportFile)
                    End If

                Case 3    '   View output to the screen
                    '       Copy lstSelectionCriteria.Items into lstScreenSelectionCriteria.Items
                    With lstSelectionCriteria
                        ' The "at least one criterion" header is added only when criteria are
                        ' combined with Or and at least one criterion exists. A bound of 0 means
                        ' an empty 1-based array.
                        If g_Analysis.OrCriteria Then
                            If UBound(g_Criteria) <> 0 Or UBound(g_DrugCriteria) <> 0 Then
                                .Items.Add(ivDictTranslate("Isolates satisfy at least one of the following criteria."))
                                .Items.Add("")
                            End If
                        End If
                        For i = 1 To UBound(g_Criteria)
                            ' Field number -1 stands for hospital day. Any other field number
                            ' takes its translated description.
                            Select Case g_Criteria(i).VariableFieldNumber
                                Case Is <> -1   'Regular field
                                    TheString = ivDictTranslate(g_LabDataFields(g_Criteria(i).VariableFieldNumber).Description) & ":   "
                                Case -1    'Time
                                    TheString = ivDictTranslate("Hospital day") & ":   "
                            End Select
                            TheString = TheString & g_Criteria(i).DisplayText
                            ' CInt(True) is -1 in Visual Basic, so the absolute value maps an
                            ' excluded criterion to 1 and an included one to 0. That index picks
                            ' the include or exclude text.
                            k = Math.Abs(CInt(g_Criteria(i).ExcludeIsolate))
                            TheString = TheString & vbTab & ivDictTranslate(g_IncludeExclude(k))   '"=" or "<>"
                            .Items.Add(TheString)
                        Next i
                        For i = 1 To UBound(g_DrugCriteria)
                            TheString = g_LabDrugs(g_DrugCriteria(i).AntibioticNumber).DrugCodeComplete & ":   "
                            TheString = TheString & g_DrugCriteria(i).DisplayText
                            k = Math.Abs(CInt(g_DrugCriteria(i).ExcludeIsolate))
                            TheString = TheString & vbTab & ivDictTranslate(g_IncludeExclude(k))   '"=" or "<>"
                            .Items.Add(TheString)
                        Next i
                    End With    'lstSelectionCriteria

                    '   Header  Organism
                    Select Case g_AnalysisOptions.AnalysisDuplicateUnit
                        Case 0
                            TotalDrugsStr = ivDictTranslate("Isolates")
                        Case 1
                            TotalDrugsStr = ivDictTranslate("Patients")
                        Case 2
                            TotalDrugsStr = ivDictTranslate("Episodes/phenotypes")
                        Case Else
                            TotalDrugsStr = ivDictTranslate("Isolates")
                    End Select

                    If g_Analysis.Study <> 3 And g_Analysis.Study <> 5 Then
                        'Resistance profiles, comments, dictionaries, duplicates, versions, RIS, LineListing, LineListingSummary, RisSummary
                        'In this group, drug holds the number of the first selected drug variable

                        If g_Analysis.Study = 7 Or g_Analysis.Study = 8 Then  'Comments, dictionaries  m_AnalysisOrganismText contains the drug name or test name
                            ' Studies 7 and 8 show only the organism text. Other table studies
                            ' also show the isolate count passed in.
                            lblOrganismName.Text = ivDictTranslate(Space(50) & "Organism") & " = " & ivOrganismDictTranslate(m_AnalysisOrganismText)
                        Else
                            lblOrganismName.Text = ivDictTranslate(Space(50) & "Organism") & " = " & ivOrganismDictTranslate(m_AnalysisOrganismText) _
                             & "   (" & "n=" & NumIsolates & " " _
                             & TotalDrugsStr & ")"
                        End If

                        ' Picks the name of the first FIXED column. If there is none, the name
                        ' stays empty.
                        For i = 1 To UBound(m_DatabaseFields)
                            If m_DatabaseFieldsOtherInfo(i).ColumnScreenStatus = "FIXED" Then
                                DrugCodeName = m_DatabaseFields(i).dbName

                                Exit For
                            End If
                        Next i

                        ' Both recordsets are rewound so the screen view starts at the first
                        ' record.
                        If m1_rstAnalysisTempFile.RecordCount <> 0 Then m1_rstAnalysisTempFile.MoveFirst()
                        If m1_rstAnalysisTempFileShort.RecordCount <> 0 Then m1_rstAnalysisTempFileShort.MoveFirst()

                    Else        'Graphs
                        ' For graphs, the count shown comes from GRAPH_TOT rather than the
                        ' NumIsolates argument.
                        lblOrganismName.Text = ivDictTranslate("Organism") & " = " & ivOrganismDictTranslate(m_AnalysisOrganismText) _
                            & "   (" & "n=" & m_GraphTot & " " _
                            & TotalDrugsStr & ")"
                    End If


                    lblOrganismName.Visible = True

                    ' On screen, the hidden-columns checkbox is always shown and unchecked,
                    ' whatever visibility the empty-column check set earlier.
                    chkShowHiddenColumns.Visible = True
                    chkShowHiddenColumns.Checked = False

                    lblOrganismName.BringToFront()
                    chkShowHiddenColumns.BringToFront()
                    Label1.Visible = False

                    resetControls()

            End Select

' Reached both when the method finishes normally and when the no-results check jumps here.
Exit_Sub:


        Catch ex As Exception
            '   Global error handler

            MessageBox.Show(ex.Message.ToString + Environment.NewLine + "Source:  " + ex.Source.ToString)
            g_CancelAnalysis = True
            Return False

        Finally
            ' Clears the re-entry flag on every exit from the Try block, so the next call can load
            ' the form again.
            Me_OpeningOutputForm = False
        End Try

        ' True here covers normal completion and the no-results case.
        Return True
    End Function

End Class
End Namespace
