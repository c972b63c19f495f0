Macro name = Organism by sex
Study = Isolate listing summary (Rows = ORGANISM, Columns = SEX)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Organism by sex.txt)
