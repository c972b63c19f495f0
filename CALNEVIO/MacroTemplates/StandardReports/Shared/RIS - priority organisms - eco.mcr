Macro name = RIS - priority organisms - eco
Study = %RIS
Organisms = eco
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_RIS - priority organisms - eco.txt)
