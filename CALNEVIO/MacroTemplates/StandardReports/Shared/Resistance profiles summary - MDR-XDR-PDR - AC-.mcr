Macro name = MDR-XDR-PDR - AC-
Study = Resistance profiles summary (Rows = Resistance profile, Columns = SPEC_DATE by YEAR)
Organisms = AC-
Output = Text File ({SessionKey}_Resistance profiles summary - MDR-XDR-PDR - AC-.txt)
