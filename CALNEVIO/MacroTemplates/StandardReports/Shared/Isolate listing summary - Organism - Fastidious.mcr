Macro name = Organism - Fastidious
Study = Isolate listing summary (Rows = ORGANISM)
Organisms = HA-, NE-, spn, BS-, SVI
Output = Text File ({SessionKey}_Isolate listing summary - Organism - Fastidious.txt)
