Macro name = Sex and age group - male
Study = Isolate listing summary (Rows = AGE)
Organisms = ALL
Isolates: SEX = m
Output = Text File ({SessionKey}_Isolate listing summary - Sex and age group - male.txt)
