Macro name = RIS - priority organisms - sau - Inpatient
Study = %RIS
Organisms = sau
Isolates: WARD_TYPE = in, inx, icu, int, i
Options, %RIS and test measurements: Number of isolates = True
Output = Text File ({SessionKey}_RIS - priority organisms - sau - Inpatient.txt)
