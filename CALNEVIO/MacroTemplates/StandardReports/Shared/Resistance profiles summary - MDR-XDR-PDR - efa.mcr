Macro name = MDR-XDR-PDR - efa
Study = Resistance profiles summary (Rows = Resistance profile, Columns = SPEC_DATE by YEAR)
Organisms = efa
Output = Text File ({SessionKey}_Resistance profiles summary - MDR-XDR-PDR - efa.txt)
