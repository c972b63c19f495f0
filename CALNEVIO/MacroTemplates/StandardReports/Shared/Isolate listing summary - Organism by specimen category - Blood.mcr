Macro name = Organism by specimen category - Blood
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Isolates: SPEC_TYPE = bl
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen category - Blood.txt)
