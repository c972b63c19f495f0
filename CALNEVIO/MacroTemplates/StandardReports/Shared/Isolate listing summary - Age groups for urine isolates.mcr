Macro name = Age groups for urine isolates
Study = Isolate listing summary (Rows = AGE, Columns = SEX)
Organisms = ALL
Isolates: SPEC_TYPE = ur
Graph: Column = f ({SessionKey}_Isolate listing summary - Age groups for urine isolates - Female.png|Urine isolates - Female)
Graph: Column = m ({SessionKey}_Isolate listing summary - Age groups for urine isolates - Male.png|Urine isolates - Male)
Output = Text File ({SessionKey}_Isolate listing summary - Age groups for urine isolates.txt)
