Macro name = Gram negative by location type
Study = Susceptibility summary (Rows = WARD_TYPE, Columns = {StatisticsVariables})
Organisms = GM-
Study antibiotics = ALL
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_%Susceptible - Gram negative by location type.txt)
