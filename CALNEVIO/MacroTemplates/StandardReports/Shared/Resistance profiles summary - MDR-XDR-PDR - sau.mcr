Macro name = MDR-XDR-PDR - sau
Study = Resistance profiles summary (Rows = Resistance profile, Columns = SPEC_DATE by YEAR)
Organisms = sau
Output = Text File ({SessionKey}_Resistance profiles summary - MDR-XDR-PDR - sau.txt)
