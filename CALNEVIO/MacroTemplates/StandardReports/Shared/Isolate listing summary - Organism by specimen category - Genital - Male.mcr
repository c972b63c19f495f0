Macro name = Organism by specimen category - Genital - Male
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = ge
Isolates: SEX = m
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Genital - Male.txt)
