Macro name = MDR-XDR-PDR - pae
Study = Resistance profiles summary (Rows = Resistance profile, Columns = SPEC_DATE by YEAR)
Organisms = pae
Output = Text File ({SessionKey}_Resistance profiles summary - MDR-XDR-PDR - pae.txt)
