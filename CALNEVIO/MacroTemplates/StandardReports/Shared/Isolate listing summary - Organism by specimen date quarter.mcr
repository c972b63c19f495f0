Macro name = Organism by specimen date quarter
Study = Isolate listing summary (Rows = ORGANISM, Columns = SPEC_DATE by QUARTER)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Organism by specimen date quarter.txt)
