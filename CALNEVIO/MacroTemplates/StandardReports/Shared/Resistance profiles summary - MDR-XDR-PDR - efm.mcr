Macro name = MDR-XDR-PDR - efm
Study = Resistance profiles summary (Rows = Resistance profile, Columns = SPEC_DATE by YEAR)
Organisms = efm
Output = Text File ({SessionKey}_Resistance profiles summary - MDR-XDR-PDR - efm.txt)
