Macro name = Gram negative by specimen type
Study = Susceptibility summary (Rows = SPEC_TYPE, Columns = {StatisticsVariables})
Organisms = GM-
Study antibiotics = ALL
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_%Susceptible - Gram negative by specimen type.txt)
