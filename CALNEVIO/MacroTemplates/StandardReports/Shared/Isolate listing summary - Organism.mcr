Macro name = Organism
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Organism.txt)
