Macro name = Organism by specimen category - Respiratory - Female
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = sp
Isolates: SEX = f
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Respiratory - Female.txt)
