Macro name = Fully tested isolates - sau
Study = Resistance profiles summary (Rows = Resistance profile, Columns = SPEC_DATE by YEAR)
Organisms = sau
Profile antibiotics = Staphylococcus sp.
Options, Resistance profiles: Omit if missing antibiotics = True
Options, Resistance profiles: Number of missing antibiotics = 1
Output = Text File ({SessionKey}_Resistance profiles summary - Fully tested isolates - sau.txt)
