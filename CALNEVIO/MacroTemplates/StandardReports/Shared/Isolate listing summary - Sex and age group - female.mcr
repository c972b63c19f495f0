Macro name = Sex and age group - female
Study = Isolate listing summary (Rows = AGE, Columns = SEX)
Organisms = ALL
Isolates: SEX = f
Graph: Column = f ({SessionKey}_Isolate listing summary - Sex and age group - female.png|Female)
Output = Text File ({SessionKey}_Isolate listing summary - Sex and age group - female.txt)
