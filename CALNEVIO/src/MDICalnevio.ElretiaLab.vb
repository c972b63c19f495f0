' Builds or refreshes the configuration of a CALNEVIO-Elretia laboratory as a chain of stages,
' each editing shared global state in turn: data entry fields, departments, the drug list with its
' panel matrices, breakpoints, fosfomycin breakpoints for one organism, and interpretation rules.
' Later stages depend on earlier ones, since breakpoints and profile names are set only after
' g_LabDrugs has been replaced. In update mode the stages merge into what is already configured.
' In create mode everything is first reset to defaults, and only the laboratory's country, code
' and name are carried over. A runtime error in any stage skips the rest and goes through a single
' handler that clears the shared antibiotics recordset filter.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Imports Microsoft.Office.Interop
Imports System.Drawing
Imports System.Linq

Namespace CALNEVIO
Partial Friend Class MDICalnevio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds or updates the lab's surveillance configuration. With UpdateElretiaLab True it
    ''' merges into the current configuration after the user confirms; with False it starts from the
    ''' defaults. Returns True only when every step completes.
    ''' </summary>
    Private Function CreateUpdateLabElretia(ByRef UpdateElretiaLab As Boolean) As Boolean

        ' Any runtime error from here on jumps to ErrHandler. The remaining stages are then
        ' skipped, while stages already finished keep their changes to the globals.
        On Error GoTo ErrHandler

        'Updates an Argentinian laboratory - BREAKPOINTS

        Dim f As Integer
        Dim pos As Integer

        Dim msgPrompt As String = String.Empty

        Dim labCountry As String = String.Empty
        Dim labCode As String = String.Empty
        Dim labName As String = String.Empty
        Dim menuItem As String = String.Empty

        Dim labDataFields(-1) As DataField
        Dim newField As New DataField

        Dim newDepartments(-1) As CodeText

        ' found is reused by the department merge and by the drug lookup, and is reset before each
        ' search.
        Dim found As Boolean

        Dim year As String = String.Empty
        Dim drugCode As String = String.Empty
        Dim interpGuideline As String = String.Empty
        Dim rs As ADODB.Recordset
        Dim testMethod As Integer
        Dim numDrugsOriginal As Integer
        Dim recDrugs As Integer
        Dim drugOriginal As Integer
        Dim diskPotency As String = String.Empty
        Dim newLabDrugs(-1) As Drug
        ' Panel matrix indexed by panel row and drug index. It is marked below and then copied
        ' into g_DrugPanels.
        Dim newPanels(-1, -1) As Integer
        Dim newProfileDrugs(-1, -1) As Integer

        Dim drugCodeComplete As String = String.Empty
        Dim newCode As Boolean

        Dim drugPos As Integer
        Dim existingDrugPos As Integer

        ' The laboratory identity is captured before anything else so it can be written back after
        ' CreateNewLabDefault in create mode, whatever that reset does to MainModule.Laboratory.
        labCountry = MainModule.Laboratory.CountryCode
        labCode = MainModule.Laboratory.LaboratoryCode
        labName = MainModule.Laboratory.LaboratoryName

        If UpdateElretiaLab = True Then
            year = "2006"
            msgPrompt = MainModule.Laboratory.LaboratoryName & vbCr & vbCr
            msgPrompt = msgPrompt & "¿Quiere actualizar la configuración de este laboratorio argentino?"
            msgPrompt = msgPrompt & vbCr & vbCr
            ' year is fixed to "2006" just above, so the four-item description of the update is
            ' always appended to the prompt.
            If year = "2005" OrElse year = "2006" Then
                msgPrompt = msgPrompt & "    1. Actualiza su lista de antibióticos y paneles" & vbCr
                msgPrompt = msgPrompt & "    2. Actualiza los puntos de corte" & vbCr
                msgPrompt = msgPrompt & "    3. Actualiza la lista de servicios y tipos de localización" & vbCr
                msgPrompt = msgPrompt & "    4. Agrega campos adicionales a la configuración" & vbCr
            End If

            ' Yes falls through to the update. No leaves before any global is touched, so the
            ' caller gets False and the configuration is unchanged.
            Select Case MsgBox(msgPrompt, MsgBoxStyle.YesNo, CALNEVIO.ivDictTranslate("Update a CALNEVIO-Elretia laboratory"))
                Case vbYes
                Case vbNo
                    Exit Function
            End Select
        Else
            CreateNewLabDefault(False)

            ' Restores the identity captured above after the default reset.
            MainModule.Laboratory.CountryCode = labCountry
            MainModule.Laboratory.LaboratoryCode = labCode
            MainModule.Laboratory.LaboratoryName = labName
        End If

        'Adds required data entry fields
        If ReadModuleFields("CALNEVIO-Elretia", labDataFields) = True Then
            ' Index 0 is unused in these configuration arrays, and loops run from 1 to UBound. If
            ' ReadModuleFields returns False, the whole field stage, including the hiding below,
            ' is skipped, but the later stages still run.
            For f = 1 To UBound(labDataFields)
                pos = 0
                With labDataFields(f)
                    ' Fields are matched by dbName ignoring case, so "x_sco" and "X_SCO" count as
                    ' the same field. pos stays 0 when nothing matches.
                    For i = 1 To UBound(g_LabDataFields)
                        If StrComp(.dbName, g_LabDataFields(i).dbName, CompareMethod.Text) = 0 Then
                            pos = i
                            Exit For
                        End If
                    Next

                    ' A new field is inserted right after the block counted by
                    ' g_NumLabDataFields_WithoutAbx rather than appended. Example: with 20 fields
                    ' and a count of 15, the count becomes 16 and the array grows to 21. Entries
                    ' 16 to 20 shift to 17 to 21, and slot 16 receives the new field, so the
                    ' fields after that block keep their order at the end.
                    If pos = 0 Then
                        g_NumLabDataFields_WithoutAbx = g_NumLabDataFields_WithoutAbx + 1
                        ReDim Preserve g_LabDataFields(UBound(g_LabDataFields) + 1)

                        For i = UBound(g_LabDataFields) To g_NumLabDataFields_WithoutAbx + 1 Step -1
                            g_LabDataFields(i) = g_LabDataFields(i - 1)
                        Next

                        ' The freed slot is first given newField, then DefineDataField fills it
                        ' from the module definition.
                        g_LabDataFields(g_NumLabDataFields_WithoutAbx) = newField
                        DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, .dbName, .dbLength, .dbType, .Description, .Category, .CodeList.DictListType, .CodeList.DictFileInfo.FilePath, .CodeList.DictFileInfo.DictFileType, .CodeList.DictFieldNameCalnevioCode, .CodeList.DictFieldNameDescription, .Human, .Animal, .Food, .IsolateListing)
                    Else
                        'Field already exists in config
                        DefineDataField(pos, g_LabDataFields, .dbName, .dbLength, .dbType, .Description, .Category, .CodeList.DictListType, .CodeList.DictFileInfo.FilePath, .CodeList.DictFileInfo.DictFileType, .CodeList.DictFieldNameCalnevioCode, .CodeList.DictFieldNameDescription, .Human, .Animal, .Food, .IsolateListing)
                    End If
                End With
            Next

            'Hides some of the standard fields
            For i = 1 To UBound(g_LabDataFields)
                ' This scan covers every configured field. Only X_SCO and X_SCV move to category
                ' HIDDEN; their other attributes are kept.
                With g_LabDataFields(i)
                    ' This Select Case compares names case-sensitively, unlike the StrComp lookup
                    ' above.
                    Select Case .dbName
                        Case "X_SCO", "X_SCV"
                            DefineDataField(i, g_LabDataFields, .dbName, .dbLength, .dbType, .Description, "HIDDEN", .CodeList.DictListType, .CodeList.DictFileInfo.FilePath, .CodeList.DictFileInfo.DictFileType, .CodeList.DictFieldNameCalnevioCode, .CodeList.DictFieldNameDescription, .Human, .Animal, .Food, .IsolateListing)
                    End Select
                End With
            Next
        End If

        'DEPARTMENTS
        ReDim newDepartments(27)
        ' The 27 department codes and texts are fixed here. TextDisplay is the translated form of
        ' Text.
        For i = 1 To UBound(newDepartments)
            With newDepartments(i)
                Select Case i
                    Case 1 : .Code = "ucia" : .Text = "UCI adultos"
                    Case 2 : .Code = "ucip" : .Text = "UCI pediátrica"
                    Case 3 : .Code = "ucin" : .Text = "UCI neonatal"
                    Case 4 : .Code = "uco" : .Text = "Unidad coronaria"
                    Case 5 : .Code = "tina" : .Text = "Terapia interm adultos"
                    Case 6 : .Code = "tinp" : .Text = "Terapia interm pediátrica"
                    Case 7 : .Code = "tinn" : .Text = "Terapia interm neonatal"
                    Case 8 : .Code = "outa" : .Text = "CEX de adultos"
                    Case 9 : .Code = "outp" : .Text = "CEX pediátricos"
                    Case 10 : .Code = "eme" : .Text = "Guardias"
                    Case 11 : .Code = "neo" : .Text = "Neonatología"
                    Case 12 : .Code = "med" : .Text = "Clínica médica de adultos"
                    Case 13 : .Code = "ped" : .Text = "Clínica médica pediátrica"
                    Case 14 : .Code = "sura" : .Text = "Cirugía de adultos"
                    Case 15 : .Code = "surp" : .Text = "Cirugía pediátrica"
                    Case 16 : .Code = "tora" : .Text = "Traum/ortop adultos"
                    Case 17 : .Code = "torp" : .Text = "Traum/ortop pediátricas"
                    Case 18 : .Code = "oma" : .Text = "Obstetricia y maternidad"
                    Case 19 : .Code = "gin" : .Text = "Ginecología"
                    Case 20 : .Code = "quea" : .Text = "Quemados adultos"
                    Case 21 : .Code = "quep" : .Text = "Quemados pediátricos"
                    Case 22 : .Code = "traa" : .Text = "Trasplantes de adultos"
                    Case 23 : .Code = "trap" : .Text = "Trasplantes pediátricos"
                    Case 24 : .Code = "urona" : .Text = "Urología/nefro de adultos"
                    Case 25 : .Code = "uronp" : .Text = "Urología/nefro pediátricos"
                    Case 26 : .Code = "dia" : .Text = "Hospital de día"
                    Case 27 : .Code = "dom" : .Text = "Internación domiciliaria"
                End Select

                .TextDisplay = CALNEVIO.ivDictTranslate(.Text)
            End With
        Next

        ' Create mode replaces the department list outright with these 27 entries.
        If UpdateElretiaLab = False Then
            ReDim Departments(UBound(newDepartments))

            For i = 1 To UBound(newDepartments)
                Departments(i) = newDepartments(i)
            Next
        Else
            ' Update mode keeps every existing department and its texts, and appends only entries
            ' whose Code is not already present, using an exact, case-sensitive match. Running the
            ' update a second time adds nothing.
            For i = 1 To UBound(newDepartments)
                found = False

                For n = 1 To UBound(Departments)
                    If Departments(n).Code = newDepartments(i).Code Then
                        found = True
                        Exit For
                    End If
                Next

                If found = False Then
                    ReDim Preserve Departments(UBound(Departments) + 1)
                    Departments(UBound(Departments)) = newDepartments(i)
                End If
            Next
        End If

        'DRUGS

        newLabDrugs = g_LabDrugs.ToArray

        ' 56 is the number of rows in the drug table below. The working arrays get room for every
        ' row under each of the three test methods. Example: with 10 existing drugs, newLabDrugs
        ' gets an upper bound of 10 + 168 = 178, and the unused slots are trimmed after the loop.
        numDrugsOriginal = 56
        ReDim Preserve newLabDrugs(UBound(g_LabDrugs) + numDrugsOriginal * 3)

        ReDim Preserve newPanels(g_NumPanels, UBound(g_LabDrugs) + numDrugsOriginal * 3)
        ReDim Preserve newProfileDrugs(g_NumPanels, UBound(g_LabDrugs) + numDrugsOriginal * 3)

        ' recDrugs starts at the last existing drug, so new drugs are written from
        ' UBound(g_LabDrugs) + 1 upward and existing drugs keep their positions.
        recDrugs = UBound(g_LabDrugs)
        ' Test methods 0, 1 and 2 are walked in that order, and all 56 table rows are evaluated
        ' for each method.
        For testMethod = 0 To 2
            For drugOriginal = 1 To numDrugsOriginal
                Dim addDrug As Boolean
                Dim estG As Boolean
                Dim fox As Boolean
                Dim iai As Boolean
                Dim atb As Boolean
                Dim ffa As Boolean
                Dim ccc As Boolean
                Dim nor As Boolean
                Dim mnc As Boolean
                Dim cli As Boolean
                Dim oxa As Boolean
                Dim ccv As Boolean
                Dim cir As Boolean
                Dim ery As Boolean
                Dim cle As Boolean
                Dim cxg As Boolean
                Dim cxl As Boolean
                Dim gea As Boolean
                Dim rcm As Boolean
                Dim ed30800ug As Boolean
                Dim pen As Boolean
                Dim clo As Boolean
                Dim zei As Boolean
                Dim pol As Boolean
                Dim zeu As Boolean

                ' Every flag is reset at the start of each row. A Dim without an initializer
                ' inside a loop keeps its value between iterations, so without this reset a flag
                ' set for one drug would carry over to the next.
                addDrug = False
                fox = False
                ccc = False
                iai = False
                ffa = False
                estG = False
                cli = False
                oxa = False
                mnc = False
                ccv = False
                nor = False
                atb = False
                cle = False
                cxg = False
                ery = False
                cir = False
                cxl = False
                rcm = False
                ed30800ug = False
                gea = False
                pen = False
                zei = False
                pol = False
                clo = False
                zeu = False

                ' Every row uses CLSI as its guideline. diskPotency is cleared so that only rows
                ' which set it, such as "10ug" for COL, carry a fixed potency.
                interpGuideline = "CLSI"
                diskPotency = String.Empty
                ' Each row gives a drug code, an optional disk potency and flags. For test method
                ' 0, sixteen of the flags choose the panel rows. For methods 1 and 2, rcm,
                ' ed30800ug, gea, pen, zei, pol, clo and zeu decide whether the drug is added at
                ' all. FOS appears twice with different potencies, which gives two separate drugs
                ' under method 0.
                Select Case drugOriginal
                    Case 1 : drugCode = "AMK" : cli = True : atb = True : cle = True
                    Case 2 : drugCode = "AMC" : cli = True : oxa = True : mnc = True : ccv = True : cxg = True
                    Case 3 : drugCode = "AMP" : estG = True : cli = True : oxa = True : nor = True : mnc = True : ccv = True : cxg = True
                    Case 4 : drugCode = "SAM" : estG = True : oxa = True : cle = True
                    Case 5 : drugCode = "AZM" : cxg = True : cxl = True
                    Case 6 : drugCode = "ATM" : atb = True
                    Case 7 : drugCode = "CEC" : cxg = True
                    Case 8 : drugCode = "FEP" : cli = True : atb = True : cle = True
                    Case 9 : drugCode = "CFM" : oxa = True
                    Case 10 : drugCode = "CTX" : ed30800ug = True : ffa = True : cli = True : oxa = True : mnc = True : ccv = True : cxg = True
                    Case 11 : drugCode = "CTC" : cli = True : oxa = True : mnc = True : ccv = True
                    Case 12 : drugCode = "FOX" : fox = True : nor = True : cli = True : ccv = True
                    Case 13 : drugCode = "CPD" : cli = True : mnc = True : ccv = True
                    Case 14 : drugCode = "CAZ" : cli = True : oxa = True : mnc = True : ccv = True : atb = True : cle = True
                    Case 15 : drugCode = "CCV" : cli = True : oxa = True : mnc = True : ccv = True : atb = True : cle = True : cle = True
                    Case 16 : drugCode = "CRO" : ed30800ug = True : ffa = True
                    Case 17 : drugCode = "CXM" : rcm = True : oxa = True : cxg = True
                    Case 18 : drugCode = "CXA" : rcm = True : oxa = True : cxg = True
                    Case 19 : drugCode = "CEP" : cli = True : oxa = True
                    Case 20 : drugCode = "CHL" : estG = True : mnc = True : cxg = True
                    Case 21 : drugCode = "CIP" : fox = True : nor = True : estG = True : cli = True : oxa = True : mnc = True : ccv = True : atb = True : cle = True : ery = True : cxl = True
                    Case 22 : drugCode = "CLI" : fox = True : nor = True : ccc = True : iai = True
                    Case 23 : drugCode = "COL" : diskPotency = "10ug" : gea = True : zei = True : pol = True : clo = True : cli = True : atb = True : cle = True
                    Case 24 : drugCode = "DOR" : diskPotency = String.Empty : atb = True : cle = True
                    Case 25 : drugCode = "ETP" : cli = True
                    Case 26 : drugCode = "ERY" : fox = True : nor = True : ccc = True : iai = True : ery = True
                    Case 27 : drugCode = "FOS" : diskPotency = "50ug" : cli = True : mnc = True : ccv = True : gea = True : zei = True : cle = True : clo = True
                    Case 28 : drugCode = "FOS" : diskPotency = "200ug" : cli = True : mnc = True : ccv = True : cle = True
                    Case 29 : drugCode = "FUS" : diskPotency = "10ug" : fox = True : nor = True
                    Case 30 : drugCode = "GEN" : fox = True : nor = True : cli = True : oxa = True : atb = True : cle = True
                    Case 31 : drugCode = "GEH" : estG = True
                    Case 32 : drugCode = "IPM" : gea = True : clo = True : cli = True : atb = True : cle = True
                    Case 33 : drugCode = "LVX" : iai = True : ccc = True : cle = True
                    Case 34 : drugCode = "LIN" : diskPotency = "15ug" : fox = True : nor = True
                    Case 35 : drugCode = "LNZ" : estG = True : fox = True : nor = True
                    Case 36 : drugCode = "MEM" : gea = True : clo = True : cli = True : atb = True : cle = True
                    Case 37 : drugCode = "MNO" : fox = True : nor = True : estG = True : cle = True
                    Case 38 : drugCode = "NAL" : cli = True : oxa = True : mnc = True : ccv = True : cxg = True : ery = True : cxl = True
                    Case 39 : drugCode = "NIT" : fox = True : nor = True : estG = True : oxa = True : ccv = True
                    Case 40 : drugCode = "NOR"
                    Case 41 : drugCode = "NOV" : diskPotency = "5ug" : nor = True
                    Case 42 : drugCode = "OXA" : fox = True : nor = True : iai = True
                    Case 43 : drugCode = "PEN" : ed30800ug = True : pen = True : ccc = True
                    Case 44 : drugCode = "PIP" : atb = True
                    Case 45 : drugCode = "TZP" : cli = True : atb = True : cle = True
                    Case 46 : drugCode = "POL" : diskPotency = "300units" : gea = True : pol = True : clo = True : cli = True : atb = True : cle = True
                    Case 47 : drugCode = "QDA" : estG = True
                    Case 48 : drugCode = "RIF" : fox = True : nor = True : iai = True : estG = True : cxl = True
                    Case 49 : drugCode = "STH" : estG = True
                    Case 50 : drugCode = "TEC" : rcm = True : fox = True : nor = True : estG = True
                    Case 51 : drugCode = "TCY" : iai = True : estG = True
                    Case 52 : drugCode = "TGC" : cli = True : cle = True : fox = True : estG = True : nor = True : gea = True : cle = True : clo = True
                    Case 53 : drugCode = "SXT" : fox = True : nor = True : iai = True : cli = True : oxa = True : mnc = True : ccv = True : cle = True : cxg = True
                    Case 54 : drugCode = "VAN" : rcm = True : fox = True : nor = True : iai = True : estG = True : ffa = True
                    Case 55 : drugCode = "TDC" : fox = True : estG = True : cli = True : cle = True
                    Case 56 : drugCode = "MIF" : fox = True : estG = True : cle = True
                End Select

                ' Test method 0 adds every row of the table.
                If testMethod = 0 Then
                    addDrug = True

                    ' A row with no fixed potency takes its potency from the antibiotics table,
                    ' except DOR, which is left without one. When several records match, the first
                    ' record's Potency is used. A drug with no matching record keeps an empty
                    ' potency.
                    If diskPotency = String.Empty And Not drugCode = "DOR" Then
                        'Verifies if there is an interpretative guideline
                        rs = g_rstAntibioticsTable
                        ' The guideline name doubles as a column name, so "CLSI" makes the filter
                        ' keep records whose [CLSI] column holds "X" for this drug code.
                        rs.Filter = "[WHON5_CODE]='" & drugCode & "' AND [" & interpGuideline & "]='X'"
                        If rs.RecordCount < 1 Then
                            If Not interpGuideline = "CLSI" Then
                                'Uses CLSI as default
                                rs.Filter = "[WHON5_CODE]='" & drugCode & "' AND [CLSI]='X'"
                                If Not rs.RecordCount < 1 Then
                                    diskPotency = String.Format("{0}", rs.Fields("Potency").Value)
                                End If
                            End If
                        Else
                            'Gets first available potency
                            diskPotency = String.Format("{0}", rs.Fields("Potency").Value)
                        End If

                        ' The filter is cleared because g_rstAntibioticsTable is shared and a
                        ' leftover filter would restrict every later reader. Setting rs to Nothing
                        ' only drops the local reference, not the shared recordset.
                        rs.Filter = String.Empty

                        rs = Nothing
                    End If

                Else
                    'Other methods
                    'Only gets drugs/methods that were available to the laboratory
                    diskPotency = String.Empty

                    ' For methods 1 and 2 the potency is always empty, so FOS at 50ug yields a
                    ' single entry per method. A row qualifies through any one listed flag: VAN is
                    ' added through rcm alone, while AMK, which has none of these flags, is
                    ' skipped.
                    If rcm = True Or ed30800ug = True Or gea = True Or pen = True Or zei = True Or pol = True Or clo = True Or zeu = True Then
                        addDrug = True
                    End If

                End If

                If addDrug = True Then
                    newCode = True
                    ' MakeDrugCodeComplete builds the key that identifies a drug by code,
                    ' guideline, method and potency. newCode is set to True before each call.
                    drugCodeComplete = MakeDrugCodeComplete(drugCode, interpGuideline, testMethod, diskPotency, newCode)

                    'Verify whether drug was previously defined
                    found = False
                    ' Only g_LabDrugs is searched, and at this point it still holds just the drugs
                    ' configured before this run. A match reuses that drug's index, so the drug is
                    ' not duplicated and its panel marks go to the existing column.
                    For i = 1 To UBound(g_LabDrugs)
                        If drugCodeComplete = g_LabDrugs(i).DrugCodeComplete Then
                            found = True
                            existingDrugPos = i
                            Exit For
                        End If
                    Next

                    If found = False Then
                        ' A new drug takes the next free slot, so recDrugs always ends as the
                        ' upper bound of the final drug list.
                        recDrugs = recDrugs + 1
                        drugPos = recDrugs

                        With newLabDrugs(drugPos)
                            .DrugCode = drugCode
                            .DiskPotency = diskPotency
                            .DrugGuideline = interpGuideline
                            .TestMethod = testMethod

                            newCode = True
                            ' The key is rebuilt from the stored fields so the record's
                            ' DrugCodeComplete matches the key used for the lookup above.
                            .DrugCodeComplete = MakeDrugCodeComplete(.DrugCode, .DrugGuideline, .TestMethod, .DiskPotency, newCode)
                        End With
                    Else
                        drugPos = existingDrugPos
                    End If

                    ' Panel rows are fixed numbers. Method 0 maps its sixteen flags to rows 1 to
                    ' 16, and methods 1 and 2 map their flags to rows 3, 4, 7, 8, 11, 12 and 13.
                    ' Under Option Strict Off, assigning True to an Integer element stores -1. A
                    ' method 1 or 2 drug that qualified only through rcm, such as VAN, gets no
                    ' panel mark, because rcm maps to no row.
                    Select Case testMethod
                        Case 0
                            If fox = True Then newPanels(1, drugPos) = True
                            If ccc = True Then newPanels(2, drugPos) = True
                            If iai = True Then newPanels(3, drugPos) = True
                            If ffa = True Then newPanels(4, drugPos) = True
                            If estG = True Then newPanels(5, drugPos) = True
                            If nor = True Then newPanels(6, drugPos) = True
                            If cli = True Then newPanels(7, drugPos) = True
                            If oxa = True Then newPanels(8, drugPos) = True
                            If mnc = True Then newPanels(9, drugPos) = True
                            If ccv = True Then newPanels(10, drugPos) = True
                            If atb = True Then newPanels(11, drugPos) = True
                            If cle = True Then newPanels(12, drugPos) = True
                            If cxg = True Then newPanels(13, drugPos) = True
                            If ery = True Then newPanels(14, drugPos) = True
                            If cir = True Then newPanels(15, drugPos) = True
                            If cxl = True Then newPanels(16, drugPos) = True

                        Case 1, 2
                            If ed30800ug = True Then newPanels(3, drugPos) = True
                            If pen = True Then newPanels(4, drugPos) = True
                            If gea = True Then newPanels(7, drugPos) = True
                            If zei = True Then newPanels(8, drugPos) = True
                            If pol = True Then newPanels(11, drugPos) = True
                            If clo = True Then newPanels(12, drugPos) = True
                            If zeu = True Then newPanels(13, drugPos) = True

                    End Select
                End If
            Next
        Next

        ' Trims the arrays to the drugs actually kept. Example: 10 existing drugs plus 60 added
        ' give recDrugs 70, so the drug dimension ends at 70.
        ReDim Preserve newLabDrugs(recDrugs)

        ' The panel matrices end with rows 0 to 20 and one column per drug index.
        ReDim Preserve newPanels(20, recDrugs)
        ReDim Preserve newProfileDrugs(20, recDrugs)

        g_LabDrugs = newLabDrugs.ToArray

        ' The target is re-dimensioned to exactly the shape of the source first. Array.Copy copies
        ' elements in flat row-major order, so each value lands in the same row and column only
        ' when both arrays have identical bounds.
        ReDim g_DrugPanels(newPanels.GetLength(0) - 1, newPanels.GetLength(1) - 1)
        Array.Copy(newPanels, g_DrugPanels, newPanels.Length)
        ReDim g_DrugPanelsSelective(newProfileDrugs.GetLength(0) - 1, newProfileDrugs.GetLength(1) - 1)
        Array.Copy(newProfileDrugs, g_DrugPanelsSelective, newProfileDrugs.Length)

        ' g_ProfileDrugs is resized to rows 0 to 30 and one column per drug index, so it matches
        ' the final drug list.
        ReDim Preserve g_ProfileDrugs(30, recDrugs)

        ' GetDrugInformation receives the final list, including both kept drugs and newly added
        ' ones.
        Call GetDrugInformation(g_LabDrugs)

        ' The breakpoint reference and default test method follow the first drug in the list. With
        ' an empty list the reference falls back to CLSI and DefaultTestMethod is left as it was.
        If UBound(g_LabDrugs) >= 1 Then
            Laboratory.BreakpointReference = g_LabDrugs(1).DrugGuideline
            Laboratory.DefaultTestMethod = g_LabDrugs(1).TestMethod
        Else
            Laboratory.BreakpointReference = "CLSI"
        End If

        ' UpdateBreakpoints runs only after g_LabDrugs and the breakpoint reference are set. It
        ' also runs before the overrides below, so those values are written after it has finished.
        Call UpdateBreakpoints()

        'Updates default breakpoints
        For i = 1 To UBound(g_LabDrugs)
            With g_LabDrugs(i)
                ' Only drugs whose DrugCodeComplete equals one of these exact keys get new
                ' defaults; all other drugs keep theirs. For FOS_ND50 both defaults are 14, so the
                ' low and high values coincide.
                Select Case .DrugCodeComplete
                    Case "FUS_ND10"
                        .LowBreakpointDefault = 15
                        .HighBreakpointDefault = 21
                    Case "LIN_ND15"
                        .LowBreakpointDefault = 17
                        .HighBreakpointDefault = 20
                    Case "TGC_ND15"
                        .LowBreakpointDefault = 15
                        .HighBreakpointDefault = 20
                    Case "TGC_NM", "TGC_NE"
                        .LowBreakpointDefault = 1
                        .HighBreakpointDefault = 4
                    Case "FOS_ND50"
                        .LowBreakpointDefault = 14
                        .HighBreakpointDefault = 14
                    Case "FOS_ND200"
                        .LowBreakpointDefault = 16
                        .HighBreakpointDefault = 16
                    Case "FOS_NM", "FOS_NE"
                        .LowBreakpointDefault = 32
                        .HighBreakpointDefault = 64
                End Select
            End With
        Next

        'intraveous fosfomycin is used for UTI - add breakpoints for UTI site of infection
        Dim drugNum As Integer
        Dim lowBkpt As Single
        Dim highBkpt As Single
        Dim lowerBkpt As Single
        Dim higherBkpt As Single
        Dim bkptPos As Integer

        For i = 1 To UBound(g_LabDrugs)
            drugNum = 0

            ' Each matched fosfomycin drug gains two EBC entries at the end of
            ' g_SpeciesBreakpoint. Example: for FOS_NM the Intravenous entry gets 32 and 64 and
            ' the Oral entry gets 64 and 256, while for FOS_ND200 both entries get 16 and 16.
            Select Case g_LabDrugs(i).DrugCodeComplete
                Case "FOS_ND200"
                    drugNum = i
                    lowBkpt = 16
                    highBkpt = 16
                    lowerBkpt = 16
                    higherBkpt = 16
                Case "FOS_NM", "FOS_NE"
                    drugNum = i
                    lowBkpt = 64
                    highBkpt = 256
                    lowerBkpt = 32
                    higherBkpt = 64
            End Select

            ' drugNum is reset to 0 for each drug, so only matched drugs append entries. The array
            ' grows by one element per entry and keeps earlier entries. DrugNumber is the drug's
            ' index in the list built above.
            If drugNum > 0 Then
                bkptPos = UBound(g_SpeciesBreakpoint) + 1
                ReDim Preserve g_SpeciesBreakpoint(bkptPos)

                With g_SpeciesBreakpoint(bkptPos)
                    .OrganismCode = "EBC"
                    .DrugNumber = drugNum
                    .DrugCodeComplete = g_LabDrugs(drugNum).DrugCodeComplete
                    .LowSpecial = lowerBkpt
                    .HighSpecial = higherBkpt
                    .SiteOfInfection = "Intravenous"
                End With

                bkptPos = UBound(g_SpeciesBreakpoint) + 1
                ReDim Preserve g_SpeciesBreakpoint(bkptPos)

                With g_SpeciesBreakpoint(bkptPos)
                    .OrganismCode = "EBC"
                    .DrugNumber = drugNum
                    .DrugCodeComplete = g_LabDrugs(drugNum).DrugCodeComplete
                    .LowSpecial = lowBkpt
                    .HighSpecial = highBkpt
                    .SiteOfInfection = "Oral"
                End With
            End If
        Next

        'Defines the antimicrobial interpretation rules
        ReDim g_ExpertRulesAbxInterpretation(5)
        ' ExportTable has the same bounds as the rules array, 0 to 5. Entries 1, 4 and 5 are True,
        ' entries 2 and 3 are False, and index 0 keeps the default False.
        Dim ExportTable(UBound(g_ExpertRulesAbxInterpretation)) As Boolean
        For i = 1 To UBound(ExportTable)
            If Not i = 2 AndAlso Not i = 3 Then
                ExportTable(i) = True
            Else
                ExportTable(i) = False
            End If
        Next

        ' The rules array was re-dimensioned without Preserve just above, so the rules are defined
        ' into fresh elements together with the export flags.
        Call DefineAbxInterpretationRules(g_ExpertRulesAbxInterpretation, ExportTable)

        ' Profile names are set last, after the drug list and panels exist.
        Call SetProfileNames()

        ' Reached only when every stage has run without a runtime error.
        CreateUpdateLabElretia = True
        Exit Function

ErrHandler:
        ' Clearing the filter here covers an error raised while the shared antibiotics recordset
        ' was filtered during the potency lookup.
        g_rstAntibioticsTable.Filter = String.Empty

        ' errMsg reports the error under this function's name, and the function then returns its
        ' default value, False.
        errMsg(Err, "CreateUpdateLabElretia", MODULE_NAME, False, False)
        Exit Function
        Resume

    End Function


End Class
End Namespace
