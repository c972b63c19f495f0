Macro name = Organism by specimen category - Genital - Female
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = ge
Isolates: SEX = f
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Genital - Female.txt)
