Macro name = RIS - priority organisms - eco - Inpatient
Study = %RIS
Organisms = eco
Isolates: WARD_TYPE = in, inx, icu, int, i
Options, %RIS and test measurements: Number of isolates = True
Output = Text File ({SessionKey}_RIS - priority organisms - eco - Inpatient.txt)
