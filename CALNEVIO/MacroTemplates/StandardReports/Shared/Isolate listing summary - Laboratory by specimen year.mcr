Macro name = Laboratory by specimen year
Study = Isolate listing summary (Rows = LABORATORY, Columns = SPEC_DATE by YEAR)
Organisms = ALL
Output = Text File ({SessionKey}_Isolate listing summary - Laboratory by specimen year.txt)
