Macro name = RIS - priority organisms - eco - Outpatient
Study = %RIS
Organisms = eco
Isolates: WARD_TYPE = out, com, eme, nur, o
Options, %RIS and test measurements: Number of isolates = True
Output = Text File ({SessionKey}_RIS - priority organisms - eco - Outpatient.txt)
