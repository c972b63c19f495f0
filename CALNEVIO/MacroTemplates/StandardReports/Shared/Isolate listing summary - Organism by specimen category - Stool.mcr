Macro name = Organism by specimen category - Stool
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = st
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Stool.txt)
