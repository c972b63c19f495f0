Macro name = Organism by specimen category - Stool - Female
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = st
Isolates: SEX = f
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Stool - Female.txt)
