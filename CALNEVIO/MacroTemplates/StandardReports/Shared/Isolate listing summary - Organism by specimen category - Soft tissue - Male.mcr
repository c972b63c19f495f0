Macro name = Organism by specimen category - Soft tissue - Male
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = wd, pu, sf
Isolates: SEX = m
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Soft tissue - Male.txt)
