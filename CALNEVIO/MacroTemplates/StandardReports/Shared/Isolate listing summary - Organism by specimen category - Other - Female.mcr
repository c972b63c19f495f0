Macro name = Organism by specimen category - Other - Female
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = eq, iq, qc
Isolates: SEX = f
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Other - Female.txt)
