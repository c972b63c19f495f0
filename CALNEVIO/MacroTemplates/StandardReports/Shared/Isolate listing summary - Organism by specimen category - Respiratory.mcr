Macro name = Organism by specimen category - Respiratory
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = sp
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Respiratory.txt)
