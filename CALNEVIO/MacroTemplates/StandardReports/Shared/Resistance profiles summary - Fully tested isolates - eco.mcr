Macro name = Fully tested isolates - eco
Study = Resistance profiles summary (Rows = Resistance profile, Columns = SPEC_DATE by YEAR)
Organisms = eco
Profile antibiotics = Gram negative
Options, Resistance profiles: Omit if missing antibiotics = True
Options, Resistance profiles: Number of missing antibiotics = 1
Output = Text File ({SessionKey}_Resistance profiles summary - Fully tested isolates - eco.txt)
