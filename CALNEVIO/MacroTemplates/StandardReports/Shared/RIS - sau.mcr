Macro name = RIS - sau
Study = %RIS
Organisms = sau
One per patient, unit = By patient, First isolate
Graph: Column = {NUMBERTESTED} ({SessionKey}_RIS - sau.png|Staphylococcus aureus)
Output = Text File ({SessionKey}_RIS - sau.txt)
