Macro name = RIS - priority organisms - kpn - Outpatient
Study = %RIS
Organisms = kpn
Isolates: WARD_TYPE = out, com, eme, nur, o
Options, %RIS and test measurements: Number of isolates = True
Output = Text File ({SessionKey}_RIS - priority organisms - kpn - Outpatient.txt)
