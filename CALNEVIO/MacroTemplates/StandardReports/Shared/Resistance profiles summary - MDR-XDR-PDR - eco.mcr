Macro name = MDR-XDR-PDR - eco
Study = Resistance profiles summary (Rows = Resistance profile, Columns = SPEC_DATE by YEAR)
Organisms = eco
Output = Text File ({SessionKey}_Resistance profiles summary - MDR-XDR-PDR - eco.txt)
