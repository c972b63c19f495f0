Macro name = Age groups for Staphylococcus aureus and Escherichia coli
Study = Isolate listing summary (Rows = AGE, Columns = ORGANISM)
Organisms = sau, eco
Graph: Column = sau ({SessionKey}_Isolate listing summary - Age groups for Staphylococcus aureus.png|Staphylococcus aureus)
Graph: Column = eco ({SessionKey}_Isolate listing summary - Age groups for Escherichia coli.png|Escherichia coli)
Output = Text File ({SessionKey}_Isolate listing summary - Age groups for Staphylococcus aureus and Escherichia coli.txt)
