Macro name = Cluster alerts resistance profiles - sau
Study = Cluster alerts (Rows = PROFILE, Columns = SPEC_DATE by WEEK)
Organisms = sau
Cluster profile antibiotics = Staphylococcus sp.
Cluster alerts:  Analysis method = Space-Time Permutation (Retrospective)
Cluster alerts:  Alert format = Consolidated signals
Graph: Row = * ({SessionKey}_Cluster alerts resistance profiles by organism - sau - {RowVariable}.png|{RowVariable})
Output = Text File ({SessionKey}_Cluster alerts resistance profiles-sau.txt)
