Macro name = RIS - priority organisms - kpn - Inpatient
Study = %RIS
Organisms = kpn
Isolates: WARD_TYPE = in, inx, icu, int, i
Options, %RIS and test measurements: Number of isolates = True
Output = Text File ({SessionKey}_RIS - priority organisms - kpn - Inpatient.txt)
