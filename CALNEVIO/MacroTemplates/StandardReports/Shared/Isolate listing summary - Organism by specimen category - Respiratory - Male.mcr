Macro name = Organism by specimen category - Respiratory - Male
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = sp
Isolates: SEX = m
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Respiratory - Male.txt)
