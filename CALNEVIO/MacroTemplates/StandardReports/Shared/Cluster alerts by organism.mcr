Macro name = Cluster alerts by organism
Study = Cluster alerts (Rows = ORGANISM, Columns = SPEC_DATE by MONTH)
Organisms = ALL
Cluster alerts:  Analysis method = Space-Time Permutation (Retrospective)
Cluster alerts:  Alert format = Consolidated signals
Graph: Row = * ({SessionKey}_Cluster alerts by organism - {RowVariable}.png|{RowVariable})
Output = Text File ({SessionKey}_Cluster alerts by organism.txt)
