' Looks up organism details in the shared recordset g_rstOrganismTable, which must already be open
' before any of these functions runs. Each function narrows the recordset with an ADO Filter
' string and then walks the matching rows. MatchOrganism fills one Organism, FindSpecies builds a
' tab-separated list of ORG codes, and LoadCommonOrganisms copies the flagged rows into
' g_CommonOrganisms. MatchOrganism and LoadCommonOrganisms set the filter back to empty before
' they return. Errors go to errMsg.
Namespace CALNEVIO
Module modCodeLookup

    Dim m_CodeDB As ADODB.Connection
    Const MODULE_NAME = "modCodeLookup"
    Dim breakflag As Integer

    Function MatchOrganism(ByRef TheOrganism As Organism) As Boolean

        On Error GoTo ErrHandler

        ' Single quotes in the code are doubled so the value stays inside the quoted filter
        ' literal. Only rows with STATUS 'C' can match.
        g_rstOrganismTable.Filter = String.Format("ORG='{0}' AND STATUS = 'C'", Replace(TheOrganism.Code, "'", "''"))
        If Not g_rstOrganismTable.EOF Then
            With g_rstOrganismTable
                ' String.Format turns each field value into a string, so a null field does not
                ' stop the copy.
                TheOrganism.name = String.Format("{0}", .Fields("ORGANISM").Value)
                TheOrganism.TypeString = String.Format("{0}", .Fields("GRAM").Value)
                TheOrganism.GenusCode = String.Format("{0}", .Fields("GENUS_CODE").Value)
                TheOrganism.GenusName = String.Format("{0}", .Fields("GENUS").Value)
                TheOrganism.Group = String.Format("{0}", .Fields("ORG_GROUP").Value)
                TheOrganism.SnomedCode = String.Format("{0}", .Fields("SCT_CODE").Value)
                TheOrganism.SnomedText = String.Format("{0}", .Fields("SCT_TEXT").Value)
                GetOrganismType(TheOrganism.TypeValue, TheOrganism.TypeString)
            End With
            MatchOrganism = True
        Else
            MatchOrganism = False
        End If
        ' Clearing the filter lets later lookups on the shared recordset see the whole table
        ' again.
        g_rstOrganismTable.Filter = String.Empty

        Exit Function

ErrHandler:
        ' On failure the filter is cleared, the shared recordset variable is set to Nothing, and
        ' the caller gets False.
        errMsg(Err, "MatchOrganism", MODULE_NAME, False, False)
        g_rstOrganismTable.Filter = String.Empty
        g_rstOrganismTable = Nothing
        Return False

    End Function

    ''' <summary>
    ''' Returns the matching ORG codes, each one followed by a tab, so the list also ends with a
    ''' tab.
    ''' </summary>
    Function FindSpecies(ByRef theOrganismCode As String, ByRef sType As String) As String

        Dim filterClause As String = String.Empty
        Dim orgcodes As String = String.Empty

        On Error GoTo ErrHandler

        ' The type is compared in upper case. A type not listed leaves filterClause empty, and an
        ' empty Filter applies no filter, so every row's code is returned.
        Select Case UCase(sType)
            Case "ALL"
                filterClause = "STATUS = 'C'"
            Case "ORGTYPE"      'Gram or yeast anaerobic
                filterClause = "GRAM = '" & Replace(theOrganismCode, "'", "''") & "' AND STATUS = 'C'"
            Case "GROUP"
                filterClause = "ORG_GROUP = '" & Replace(theOrganismCode, "'", "''") & "' AND STATUS = 'C'"

            Case "SUB_GROUP"
                filterClause = "SUB_GROUP = '" & Replace(theOrganismCode, "'", "''") & "' AND STATUS = 'C'"
            Case "GENUS"
                filterClause = "GENUS_CODE = '" & Replace(theOrganismCode, "'", "''") & "' AND STATUS = 'C'"
            Case "SPECIES"
                'Next line is for TYPES, SPECIES, TYPE1 tags which contain sub groups instead of species
                Select Case theOrganismCode
                    ' For SPECIES the list is fixed and the recordset is not read. For example,
                    ' "BSA" gives "bsa" & vbTab & "spy" & vbTab. Any other code gives an empty
                    ' string.
                    Case "BSA" : orgcodes = "bsa" & vbTab & "spy" & vbTab
                    Case "BSB" : orgcodes = "bsb" & vbTab & "sgc" & vbTab
                    Case "CDF" : orgcodes = "cdf" & vbTab & "cd+" & vbTab & "cd-" & vbTab
                    Case "HIN" : orgcodes = "hin" & vbTab & "hxt" & vbTab & "hxb" & vbTab & "hib" & vbTab
                    Case "NME" : orgcodes = "nme" & vbTab & "nmo" & vbTab & "nma" & vbTab & "nmb" & vbTab & "nmc" & vbTab
                End Select
        End Select

        If UCase(sType) <> "SPECIES" Then              'Genus or group
            g_rstOrganismTable.Filter = filterClause
            With g_rstOrganismTable
                ' If the filter matches no rows, MoveFirst raises an error and control goes to
                ' ErrHandler.
                .MoveFirst()
                'More than one per group
                Do While Not (.EOF)
                    orgcodes = orgcodes & g_rstOrganismTable.Fields("ORG").Value & vbTab
                    .MoveNext()
                Loop
            End With
            'Add NARMS enterobacters if genus lookup, narms lab and genus ENT
            If UCase(sType) = "GENUS" And g_NarmsLab AndAlso theOrganismCode = "ENT" Then
                orgcodes = orgcodes & "epr" & vbTab
            End If
        End If
        Return orgcodes

ErrHandler:
        errMsg(Err, "FindSpecies", MODULE_NAME, False, False)
        ' The return value is never set on this path, so the caller receives Nothing.
        Exit Function
        Resume

    End Function

    Public Function LoadCommonOrganisms() As Integer

        Dim RecCount As Integer
        Dim NextItem(0 To 100) As Integer
        Dim i As Integer

        On Error GoTo Quick_Exit


        ' Selects only the rows whose COMMON column is not empty.
        g_rstOrganismTable.Filter = "COMMON <> ''"
        RecCount = g_rstOrganismTable.RecordCount
        breakflag = 1
        If (RecCount <> 0) Then
            ' The array is sized one slot larger than the count and slot 0 is left unused. For
            ' example, 3 common rows give indexes 0 to 3, and slots 1 to 3 are filled.
            ReDim Preserve g_CommonOrganisms(0 To RecCount)
            With g_rstOrganismTable
                .MoveFirst()
                i = 0
                Do Until .EOF
                    ' i is increased before the fields are copied, so the first row goes into slot
                    ' 1.
                    i += 1
                    g_CommonOrganisms(i).Code = String.Format("{0}", .Fields("ORG").Value)
                    g_CommonOrganisms(i).name = String.Format("{0}", .Fields("ORGANISM").Value)
                    g_CommonOrganisms(i).GenusCode = String.Format("{0}", .Fields("GENUS_CODE").Value)
                    g_CommonOrganisms(i).GenusName = String.Format("{0}", .Fields("GENUS").Value)
                    g_CommonOrganisms(i).SnomedCode = String.Format("{0}", .Fields("SCT_CODE").Value)
                    g_CommonOrganisms(i).SnomedText = String.Format("{0}", .Fields("SCT_TEXT").Value)
                    g_CommonOrganisms(i).Group = String.Format("{0}", .Fields("ORG_GROUP").Value)
                    .MoveNext()
                Loop
            End With
        End If
        g_rstOrganismTable.Filter = String.Empty
        LoadCommonOrganisms = RecCount
        Exit Function

Quick_Exit:
        errMsg(Err, "LoadCommonOrganisms", MODULE_NAME, False, False)
        If g_rstOrganismTable IsNot Nothing Then g_rstOrganismTable.Filter = String.Empty
        g_rstOrganismTable = Nothing
        ' After an error, the function returns the index it had reached, and the row at that index
        ' may be only partly filled.
        LoadCommonOrganisms = i
        Exit Function
        Resume

    End Function

End Module
End Namespace
