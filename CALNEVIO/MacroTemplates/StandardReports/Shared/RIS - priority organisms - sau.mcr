Macro name = RIS - priority organisms - sau
Study = %RIS
Organisms = sau
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_RIS - priority organisms - sau.txt)
