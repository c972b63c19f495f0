Macro name = Organism by specimen category - Stool - Male
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = st
Isolates: SEX = m
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Stool - Male.txt)
