Macro name = Sex and age group - female
Study = Isolate listing summary (Rows = AGE)
Organisms = ALL
Isolates: SEX = f
Output = Text File ({SessionKey}_Isolate listing summary - Sex and age group - female.txt)
