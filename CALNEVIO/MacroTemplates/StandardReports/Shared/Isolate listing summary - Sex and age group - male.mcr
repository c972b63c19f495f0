Macro name = Sex and age group - male
Study = Isolate listing summary (Rows = AGE, Columns = SEX)
Organisms = ALL
Isolates: SEX = m
Graph: Column = m ({SessionKey}_Isolate listing summary - Sex and age group - male.png|Male)
Output = Text File ({SessionKey}_Isolate listing summary - Sex and age group - male.txt)
