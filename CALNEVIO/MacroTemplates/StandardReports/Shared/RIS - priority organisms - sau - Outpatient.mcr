Macro name = RIS - priority organisms - sau - Outpatient
Study = %RIS
Organisms = sau
Isolates: WARD_TYPE = out, com, eme, nur, o
Options, %RIS and test measurements: Number of isolates = True
Output = Text File ({SessionKey}_RIS - priority organisms - sau - Outpatient.txt)
