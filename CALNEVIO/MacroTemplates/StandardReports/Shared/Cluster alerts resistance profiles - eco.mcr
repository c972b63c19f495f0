Macro name = Cluster alerts resistance profiles - eco
Study = Cluster alerts (Rows = PROFILE, Columns = SPEC_DATE by WEEK)
Organisms = eco
Cluster profile antibiotics = Gram negative
Cluster alerts:  Analysis method = Space-Time Permutation (Retrospective)
Cluster alerts:  Alert format = Consolidated signals
Graph: Row = * ({SessionKey}_Cluster alerts resistance profiles by organism - eco - {RowVariable}.png|{RowVariable})
Output = Text File ({SessionKey}_Cluster alerts resistance profiles-eco.txt)
