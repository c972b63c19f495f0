Macro name = MDR-XDR-PDR - kpn
Study = Resistance profiles summary (Rows = Resistance profile, Columns = SPEC_DATE by YEAR)
Organisms = kpn
Output = Text File ({SessionKey}_Resistance profiles summary - MDR-XDR-PDR - kpn.txt)
